Imports DORLEMEXUpdateManagerSupport

'starts the program: opens the Releases window, and again for as long as it asks to be reloaded
Public Class Start

    Public mbReloadReleaseForm As Boolean

    Public Shared Sub Main()
        Dim oStart As New Start
        Dim oSettings As New Config

        Do
            oStart.mbReloadReleaseForm = False
            Dim frm As New Releases(oSettings)
            frm.frmOpener = oStart
            Application.Run(frm)
        Loop While oStart.mbReloadReleaseForm
    End Sub

End Class
