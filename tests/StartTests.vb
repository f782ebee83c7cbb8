''' <summary>
''' Tests that Start fills the main window's title, reader status, version and trademark text
''' without message boxes, and that RaiseError throws with the error-resource text.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartShowsTheWindowWithTheHandlersNameAndTheReaderState()
        Using run As New ProgramRun
            run.AddReader("0.chk")
            run.Start()
            Assert.Equal("PriraTec", run.Form.Text)
            Assert.Equal("Reader ready: 1 label", run.Form.lblStatus.Text)
            Assert.StartsWith("1.0.0p - Reader version 2.0.4", run.Form.ReaderAndSoftwareVersionLabel.Text)
            Assert.Contains("PriraTec is a trademark of WeldaRio, Inc.", run.Form.AddressEtc.Text)
            Assert.Empty(run.Boxes)
        End Using
    End Sub

    <Fact>
    Public Sub RaiseErrorRaisesTheNumberWithTheTextOfErrorResource()
        Dim raised As Exception = Nothing
        Dim number As Integer
        Try
            modErrorHandling.RaiseError(modErrorHandling.MyUnhandledError, "THIDReader:Test")
        Catch ex As Exception
            raised = ex
            ' Err.Number is read inside the Catch, where the VB Err object still holds the raised
            ' number.
            number = Err.Number
        End Try
        Assert.NotNull(raised)
        Assert.Equal(vbObjectError + 9999, number)
        Assert.Equal("An unexpected error occurred in the reader interface.", raised.Message)
    End Sub

End Class
