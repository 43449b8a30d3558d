''' <summary>
''' These tests check the console output of Module1. Run sends Console output to a StringWriter and
''' supplies one newline as input, so a read for Enter finds a line, then returns the captured text.
''' The first test runs Main and expects, in order, initialization, non-blank identity fields,
''' amplified then pass-through routing, a zero error query and close, with no exception message.
''' The second uses QueuedErrors, whose Utility is itself and whose ErrorQuery gives -101, -102,
''' then 0, and expects those messages in order from exactly three queries, so reading stops at code
''' zero.
''' </summary>
Public Class Module1Tests

    Private Function Run(action As Action) As String
        Dim output As New StringWriter
        Console.SetOut(output)
        Console.SetIn(New StringReader(Environment.NewLine))
        action()
        Return output.ToString()
    End Function

    <Fact>
    Public Sub SimulatedRunInitializesIdentifiesRoutesReadsQueueAndCloses()
        Dim output = Run(AddressOf Module1.Main)

        Assert.Matches("(?s)Driver Initialized.*Revision: +\S.*Vendor: +\S.*Description: +\S.*Model: +\S.*FirmwareRev: +\S" &
            ".*Amplified the signal.*Passing through the signal.*ErrorQuery: 0.*Driver Closed.*Done - Press Enter to Exit", output)
        Assert.DoesNotContain("Exception Error:", output)
    End Sub

    <Fact>
    Public Sub ReadInstruemtErrorReadsUntilCodeZero()
        Dim driver As New QueuedErrors
        Dim output = Run(Sub() Module1.ReadInstruemtError(driver))

        Assert.Matches("(?s)ErrorQuery: -101, first.*ErrorQuery: -102, second.*ErrorQuery: 0, empty", output)
        Assert.Equal(3, driver.Calls)
    End Sub

    Private Class QueuedErrors
        Implements IIviDriver, IIviDriverUtility
        Public Calls As Integer

        Public ReadOnly Property Utility As IIviDriverUtility Implements IIviDriver.Utility
            Get
                Return Me
            End Get
        End Property

        Public Sub ErrorQuery(ByRef ErrorCode As Integer, ByRef ErrorMessage As String) Implements IIviDriverUtility.ErrorQuery
            Calls += 1
            ErrorCode = {-101, -102, 0}(Calls - 1)
            ErrorMessage = {"first", "second", "empty"}(Calls - 1)
        End Sub
    End Class

End Class
