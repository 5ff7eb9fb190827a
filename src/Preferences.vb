' Stores a language code and a serial port name as two public string fields.
Imports System.Xml.Serialization

Public Class Preferences
    Public LanguageCode As String
    Public SerialPortName As String
End Class
