Partial Public Class frmMain

    ''' <summary>
    ''' Sets up the variables that the listing routines use: the running list file (ListFile),
    ''' named after the open project as File > Open names it (base name plus ".rlst"). File > New
    ''' .hgz does not name it, so it is set here before every listing.
    ''' </summary>
    Private Sub CreateListofVariables()
        ListFile = GetBaseFName(BbkObsFile) & ".rlst"
    End Sub

End Class
