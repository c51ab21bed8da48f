''' <summary>
''' Progress form whose Cancel button only records a flag, exposed through BlnCanceledClicked for
''' callers to read and reset; clicking stops no work itself.
''' </summary>
Public Class frmProgress

    Private blnCancelClicked As Boolean
    
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        blnCancelClicked = True
    End Sub

    Public Property BlnCanceledClicked() As Boolean
        Get
            Return blnCancelClicked
        End Get
        Set(ByVal Value As Boolean)
            blnCancelClicked = Value
        End Set
    End Property

End Class
