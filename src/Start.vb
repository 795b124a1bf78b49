Imports DORLEMEXUpdateManagerSupport

'starts the program: opens the Releases window, and again for as long as it asks to be reloaded
Public Class Start

    Public mbReloadReleaseForm As Boolean = True

    Public Shared Sub Main()
        Dim oStart As New Start
        Dim oSettings As New Config

        While oStart.mbReloadReleaseForm
            oStart.mbReloadReleaseForm = False
            Dim frm As New Releases(oSettings)
            frm.frmOpener = oStart
            Application.Run(frm)
        End While
    End Sub

End Class
