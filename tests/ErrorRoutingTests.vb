Imports prjMainApp

Public Class ErrorRoutingTests

    ''' <summary>
    ''' Throwing and catching gives the exception a stack trace naming Thrown, which the first log
    ''' line is checked for.
    ''' </summary>
    Private Function Thrown(ByVal message As String) As Exception
        Try
            Throw New InvalidOperationException(message)
        Catch ex As Exception
            Return ex
        End Try
    End Function

    <Fact>
    Public Sub ModuleErrorsReachTheHostLogOnceTheWidgetExists()
        prjMostActiveByPeriod.mdlMain.frmMainAppRef = Nothing
        ComparativeRelativeStrength.mdlFunctions.frmMainRef = Nothing
        ' With both references cleared these two calls have no host window; the later count of two
        ' shows they were dropped, not kept for later.
        prjMostActiveByPeriod.mdlMain.AddErrorToLog("Sub Before()", Thrown("dropped"))
        ComparativeRelativeStrength.mdlFunctions.AddErrorToLog("Sub Before()", Thrown("dropped"))

        Dim main As New frmMain()
        main.AddMostActiveByPeriodPage()
        main.AddComparativeRelativeStrengthPage()
        ' Adding the two pages is what lets these errors reach main.lstLog.
        prjMostActiveByPeriod.mdlMain.AddErrorToLog("Sub LoadControl()", Thrown("no data"))
        ComparativeRelativeStrength.mdlFunctions.AddErrorToLog("Sub DrawChart()", Thrown("no chart"))

        Dim lines As List(Of String) = main.lstLog.Items.Cast(Of String)().ToList()
        Assert.Equal(2, lines.Count)
        ' Each line holds the method, a colon, the message and a comma, with the stack trace after
        ' it.
        Assert.Contains("Sub LoadControl(): no data, ", lines(0))
        Assert.Contains("Thrown", lines(0))
        Assert.Contains("Sub DrawChart(): no chart, ", lines(1))
    End Sub
End Class
