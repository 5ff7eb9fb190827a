''' <summary>
''' Declares a class with no fields or methods.
''' </summary>
Public Class LanguageForm

End Class
