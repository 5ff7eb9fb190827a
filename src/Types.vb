' Declares plain value-type records with no behaviour: a route that holds forced register values
' and an ordered step array, and a wrapper around an integer.
Imports VB = Microsoft.VisualBasic
Public Structure WizardRoute
   Structure ForcedValue
      Dim Register As String
      Dim Value As Integer
   End Structure

   Dim Text As String
   Dim Comment As String
   Dim ForcedValues() As ForcedValue

   Structure WizardStep
      Dim Register As String
      Dim Value As Integer
      Dim Traversed As Boolean
      Dim ComboIndex As Integer
      Dim Comment As String
   End Structure

   Dim WizardSteps() As WizardStep

End Structure

Public Structure IntValue
   ''' <summary>
   ''' This sentinel equals the smallest 32-bit integer, so it still fits in the Integer Value
   ''' field.
   ''' </summary>
   Const NOT_VALID As Long = -2147483648
   Dim Value As Integer
End Structure
