' Wraps a forward-only XmlTextReader so callers can walk an XML file by section. A caller first
' locates an element with GoToSection, by name alone or by an attribute value, and then pulls
' child elements with ReadNextElement and ReadElementString. The shared m_OnNextNode flag records
' when the reader has already been moved onto the next node, so the next scan tests that node
' instead of reading past it. To search again from the start, the caller passes FromBOF, which
' reopens the file.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports System.Xml
Public Class XmlLanguageReader
   Private Class InnerXmlTextReader : Inherits XmlTextReader
      Public Sub New(ByVal XmlFileName As String)
         MyBase.New(XmlFileName)
         ' With no resolver, the reader does not fetch external resources that the file refers to,
         ' such as DTDs.
         Me.XmlResolver = Nothing
      End Sub

      ' Skip and ReadElementString leave the reader on the node after the element; when that is
      ' the next element itself, it must be tested before reading on.
      Private m_OnNextNode As Boolean

      Public Overrides Function ReadElementString() As String
         ReadElementString = MyBase.ReadElementString()
         ' Tells the next ReadNextElement, or the attribute search, to test the current node
         ' before calling Read.
         m_OnNextNode = True
      End Function

      ''' <summary>
      ''' Always calls Read before testing, and returns False once the end of the file is reached.
      ''' </summary>
      Public Function GoToSection(ByVal SectionName As String) As Boolean
         While Not Me.EOF
            Me.Read()
            If Me.NodeType = XmlNodeType.Element And Me.Name = SectionName Then
               Return True
            End If
         End While
         Return False
      End Function

      Public Function GoToSection(ByVal SectionName As String, ByVal AttributeName As String, ByVal AttributeValue As String) As Boolean
         While Not Me.EOF
            If Not m_OnNextNode Then Me.Read()
            m_OnNextNode = False
            ' Elements without attributes are not skipped, so the search still descends into their
            ' children.
            If Me.NodeType = XmlNodeType.Element And Me.Name = SectionName And Me.HasAttributes Then
               If MyBase.GetAttribute(AttributeName) = AttributeValue Then
                  Return True
               Else
                  ' Skip passes over the whole subtree, including nested elements with the same
                  ' name. Setting the flag makes the next pass test the node where Skip landed.
                  Me.Skip()
                  m_OnNextNode = True
               End If
            End If
         End While
         Return False
      End Function

      Public Function ReadNextElement(ByVal ElemName As String) As Boolean
         Dim NodeRead As Boolean

         While Not Me.EOF
            NodeRead = m_OnNextNode OrElse Me.Read()
            m_OnNextNode = False
            If Not NodeRead Then
               Return False
            End If

            Select Case Me.NodeType
               Case XmlNodeType.Element
                  If Me.Name = ElemName Then
                     Return True
                  End If
               Case XmlNodeType.EndElement
                  If Me.Name <> ElemName Then
                     Return False
                  End If
            End Select
         End While
      End Function

   End Class

   ''' <summary>
   ''' The reader is replaced whenever a search restarts from the top, and the file name is kept so
   ''' that the reopen is possible.
   ''' </summary>
   Private theReader As InnerXmlTextReader
   Private theXmlFileName As String

   Public Sub New(ByVal XmlFileName As String)
      theXmlFileName = XmlFileName
      theReader = New InnerXmlTextReader(theXmlFileName)
   End Sub

   Public Sub Close()
      theReader.Close()
      theXmlFileName = Nothing
   End Sub

   ''' <summary>
   ''' A forward-only reader cannot rewind, so FromBOF closes it and opens a fresh one on the same
   ''' file.
   ''' </summary>
   Public Function GoToSection(ByVal SectionName As String, ByVal AttributeName As String, ByVal AttributeValue As String, ByVal FromBOF As Boolean) As Boolean
      If FromBOF Then
         If theReader IsNot Nothing Then
            theReader.Close()
         End If

         theReader = New InnerXmlTextReader(theXmlFileName)
         If theReader Is Nothing Then
            Return False
         End If
      End If
      Return theReader.GoToSection(SectionName, AttributeName, AttributeValue)
   End Function

   Public Function GoToSection(ByVal SectionName As String, ByVal AttributeName As String, ByVal AttributeValue As String) As Boolean
      Return theReader.GoToSection(SectionName, AttributeName, AttributeValue)
   End Function

   Public Function GoToSection(ByVal SectionName As String) As Boolean
      Return theReader.GoToSection(SectionName)
   End Function

   ' For internal use, very simple reading:
   Public Function ReadNextElement(ByVal ElemName As String) As Boolean
      Return theReader.ReadNextElement(ElemName)
   End Function

   Public Function ReadElementString() As String
      Return theReader.ReadElementString()
   End Function

   Public Function ReadElementContentAsInt() As Integer
      ' Unlike ReadElementString, this call does not set the next-node flag.
      Return theReader.ReadElementContentAsInt()
   End Function

   Public Function HasAttributes() As Boolean
      Return theReader.HasAttributes
   End Function

   Public Function GetAttribute(ByVal name As String) As String
      Return theReader.GetAttribute(name)
   End Function

End Class
