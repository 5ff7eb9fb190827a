' Holds the setup strings, the register list and the wizard routes, and finds a register by a
' linear search on its exact name.
Imports System.Xml.Serialization

Public Class RfToolConfig
    Public Setup As SSetup
    Public Structure SSetup
        Dim FormTitle As String
        Dim CompanyLogoFileName As String
        Dim WebURL As String
        Dim PanelLogoColorName As String
    End Structure
    Public Registers() As Register
    Public Function GetRegisterByName(ByVal RegisterName As String) As Register
        Dim aRegister As Register

        For Each aRegister In Registers
            If aRegister.Name = RegisterName Then Return aRegister
        Next

        ' Returns Nothing when no name matches, and the first match wins when names repeat.
        Return Nothing
    End Function
    Public WizardRoutes() As WizardRoute
End Class
