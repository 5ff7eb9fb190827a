''' <summary>
''' Checks the program's rule and data classes directly: lock conditions on register values, the XML
''' language reader and ConfigReport. The two helpers build lock conditions and possible values
''' compactly. The lock tests start the form first, because the registers' lock conditions read
''' values from the program's own instance.
''' </summary>
Public Class RuleTests
    Inherits FormTest

    ''' <summary>
    ''' Bounds are taken in pairs as from/to ranges. For example, ("S200", 0, 1, 3, 5) gives ranges
    ''' 0–1 and 3–5. Integer division drops an odd trailing bound.
    ''' </summary>
    Private Shared Function Condition(ByVal registerName As String, ByVal ParamArray bounds() As Integer) As Register.LockCondition
        Dim subCondition As New Register.LockSubCondition With {.RegisterName = registerName}
        subCondition.ValueRanges = Enumerable.Range(0, bounds.Length \ 2).Select(
            Function(i) New Register.ValueRange With {.FromValue = bounds(2 * i), .ToValue = bounds(2 * i + 1)}).ToArray
        Return New Register.LockCondition With {.LockSubConditions = {subCondition}}
    End Function

    Private Shared Function Value(ByVal theValue As Integer, ByVal ParamArray conditions() As Register.LockCondition) As Register.PossibleValue
        ' A value with no conditions gets Nothing, not an empty array.
        Return New Register.PossibleValue With {.Value = theValue, .LockConditions = If(conditions.Length = 0, Nothing, conditions)}
    End Function

    <Fact>
    Public Sub IsValueLockedWhenAnyConditionHasAllItsSubConditionsInRange()
        ' The saved report gives S200=3 and S220=0, which the conditions below are matched
        ' against.
        WriteLastConfig(3, 0)
        StartForm()
        Dim both = Condition("S200", 3, 3)
        both.LockSubConditions = {both.LockSubConditions(0), Condition("S220", 1, 2).LockSubConditions(0)}
        Dim reg As New Register With {.PossibleValues = {
            Value(0),
            Value(1, Condition("S200", 1, 3)),
            Value(2, Condition("S200", 4, 9)),
            Value(3, Condition("S200", 0, 1, 3, 5)),
            Value(4, both),
            Value(5, Condition("S220", 1, 2), Condition("S220", 0, 0))}}
        ' With S200=3 and S220=0: 0 has no condition; 1 matches 1–3; 2 misses 4–9; 3 matches 3–5;
        ' 4 fails its S220 range 1–2; and 5 matches its second condition, 0–0. Value 6 is in no
        ' PossibleValues entry yet is expected locked.
        Dim locked = Enumerable.Range(0, 7).Where(Function(v) reg.IsValueLocked(v))
        Assert.Equal({1, 3, 5, 6}, locked)
    End Sub

    <Fact>
    Public Sub IsValueLockedIgnoresARegisterWithNoKnownValue()
        StartForm()
        ' With no saved report, S200 has no known value, so even a range from MinValue leaves the
        ' value unlocked.
        Dim reg As New Register With {.PossibleValues = {Value(0, Condition("S200", Integer.MinValue, 9))}}
        Assert.False(reg.IsValueLocked(0))
    End Sub

    <Fact>
    Public Sub LanguageReaderFindsSectionsAndReadsTheMessagesOfOne()
        Dim fileName As String = Path.Combine(Folder, "languages.xml")
        ' English holds a nested Language element, which section search must count as a section of
        ' its own.
        File.WriteAllText(fileName, "<Languages>" & vbLf &
            "<Language Code=""ENG"" Name=""English"">" & vbLf & "<Message Tag=""_A"">One</Message>" & vbLf &
            "<Language Code=""ITA"" Name=""Nested"" />" & vbLf & "</Language>" &
            "<Language Code=""ITA"" Name=""Italiano"">" & vbLf & "<Message Tag=""_A"">Uno</Message>" &
            "<Message Tag=""_B"">Due</Message>" & vbLf & "</Language>" & vbLf &
            "<Language Code=""FRA"" Name=""Français"">" & vbLf & "<Message Tag=""_A"">Un</Message>" & vbLf & "</Language>" & vbLf &
            "</Languages>")
        Dim reader As New XmlLanguageReader(fileName)
        Dim names As New List(Of String)
        While reader.GoToSection("Language")
            names.Add(reader.GetAttribute("Name"))
        End While
        Assert.Equal({"English", "Nested", "Italiano", "Français"}, names)

        ' After the scan has run out, True still finds ITA. At 629, searching without True finds
        ' no ENG after ITA.
        Assert.True(reader.GoToSection("Language", "Code", "ITA", True))
        Assert.Equal("Italiano", reader.GetAttribute("Name"))
        Dim messages As New List(Of String)
        ' Reading stops at the end of the ITA section, so FRA's message is not included.
        While reader.ReadNextElement("Message")
            messages.Add(reader.GetAttribute("Tag") & "=" & reader.ReadElementString())
        End While
        Assert.Equal({"_A=Uno", "_B=Due"}, messages)
        Assert.False(reader.GoToSection("Language", "Code", "ENG"))
        Assert.True(reader.GoToSection("Language", "Code", "ENG", True))
        reader.Close()
    End Sub

    <Fact>
    Public Sub ConfigReportAddsParametersInOrderAndClears()
        Dim report As New ConfigReport With {.Description = "Report"}
        For Each name In {"S200", "S210", "S220"}
            report.AddParameter(New ConfigReport.Parameter With {.Name = name, .Value = name.Length})
        Next
        Assert.Equal({"S200", "S210", "S220"}, report.Parameters.Select(Function(p) p.Name))
        report.ClearParameters()
        ' Clearing sets Parameters to Nothing and resets Description to an empty string.
        Assert.Null(report.Parameters)
        Assert.Equal("", report.Description)
    End Sub
End Class
