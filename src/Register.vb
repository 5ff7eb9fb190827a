''' <summary>
''' Describes one register: its labels, its default value, the values it can take, and when those
''' values are locked. A value is locked when any of its lock conditions holds. A condition holds
''' only when all of its sub-conditions hold. A sub-condition holds when another register's value,
''' fetched through RfToolForm.theForm.GetRegisterValue, falls in one of its inclusive ranges.
''' </summary>
Public Class Register
    Public Name As String
    Public Text As String
    Public Units As String
    Public DefaultValue As Integer
    Public SafeValue As Integer
    Public SaveValueIsValid As Boolean
    Public structure ValueRange
        Public FromValue As Integer
        Public ToValue As Integer
    End Structure
    Public Structure LockSubCondition
        Public RegisterName As String
        Public ValueRanges() As ValueRange
        Public IsValue As Object 'String or Boolean
        Public Function IsTrue() As Boolean
            Dim RegisterValue As Integer
            Dim aValueRange As ValueRange

            RegisterValue = RfToolForm.theForm.GetRegisterValue(RegisterName)
            ' An Integer.MinValue result is taken as no value, so the sub-condition fails before
            ' any range is tested.
            If RegisterValue = Integer.MinValue Then Return False
            For Each aValueRange In ValueRanges
                ' Both bounds are inclusive, so a range of 3 to 5 matches 3, 4 and 5.
                If aValueRange.FromValue <= RegisterValue And RegisterValue <= aValueRange.ToValue Then Return True
            Next
            Return False
        End Function
    End Structure
    Public Structure LockCondition
        Public LockSubConditions() As LockSubCondition
        Public Function IsTrue() As Boolean
            Dim aLockSubCondition As LockSubCondition

            ' The first false sub-condition returns False, so all must hold, and an empty array
            ' yields True.
            For Each aLockSubCondition In LockSubConditions
                If Not aLockSubCondition.IsTrue Then Return False
            Next

            Return True
        End Function
    End Structure
    Public Structure PossibleValue
        Public Text As String
        Public Value As Integer
        Public Comment As String
        Public LockConditions() As LockCondition
    End Structure
    Public PossibleValues() As PossibleValue
    ''' <summary>
    ''' Starts at Integer.MinValue, the same marker that LockSubCondition.IsTrue treats as no value.
    ''' </summary>
    Public CurrentValue As Integer = Integer.MinValue
    Public Function IsValueLocked(theValue As Integer) As Boolean
            Dim aLockCondition As LockCondition
            Dim aPossibleValue As PossibleValue

            For Each aPossibleValue In PossibleValues
                If aPossibleValue.Value = theValue Then
                    ' A listed value with no lock conditions is never locked.
                    If aPossibleValue.LockConditions Is Nothing Then Return False
                    For Each aLockCondition In aPossibleValue.LockConditions
                        ' Conditions are combined with OR, so one true condition locks the value.
                        If aLockCondition.IsTrue Then Return True
                    Next
                    Return False
                End If
            Next
            ' A value missing from PossibleValues counts as locked, for example 7 when only 0 and
            ' 1 are listed.
            Return True
    End Function
    Private AllowedValues() As Integer
    Public Function GetDefaultValueIndex() As Integer
            Dim i As Integer

            For i = 0 To PossibleValues.GetUpperBound(0)
                If PossibleValues(i).Value = DefaultValue Then Return i
            Next
    End Function
    Public Function GetTextOfValue(ByVal Value As Integer) As String
        Dim aPossibleValue As PossibleValue

        For Each aPossibleValue In PossibleValues
            If aPossibleValue.Value = Value Then Return aPossibleValue.Text
        Next

        ' Nothing means the value has no entry in PossibleValues.
        Return Nothing
    End Function
    Public Function GetTextOfCurrentValue() As String
        Return GetTextOfValue(CurrentValue)
    End Function
End Class
