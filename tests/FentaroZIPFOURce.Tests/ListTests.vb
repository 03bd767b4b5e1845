''' <summary>
''' The wrapper's NCOALink list calls over the ZIPFOURce.dll stand-in (stubs/ZIPFOURce), which
''' holds no PAF licence.
''' </summary>
Public Class ListTests
    <Fact>
    Public Sub A_list_is_refused_without_a_PAF_licence_on_file_and_a_list_never_started_cannot_be_reset()
        Dim Engine As New ZIPFOURce()
        Engine.Open(New ZIPFOURce.TEncoderInformation(True))
        Try
            Assert.Throws(Of ZIPFOURceExceptionPafDbIdNotOnFile)(Sub() Engine.StartNcoaList("LIST1", 1234, "PAF1", "BROKER1", "ADMIN1", "C", "1", 18, "A", 0))
            Assert.Equal(New String() {""}, Engine.GetLists())
            Assert.Throws(Of ZIPFOURceExceptionListNameNotDefined)(Sub() Engine.ResetListCounts("LIST1"))
        Finally
            Engine.Close()
        End Try
    End Sub
End Class
