Public Class frmLangs
    ''' <summary>
    ''' Backing field for pApplication; it must be set before the form loads, because both Load and
    ''' OK read Config.pLanguages through it.
    ''' </summary>
    Private mApplication As ellaLia.Application
    Public Property pApplication() As ellaLia.Application
        Get
            Return mApplication
        End Get
        Set(ByVal value As ellaLia.Application)
            mApplication = value
        End Set
    End Property
    ''' <summary>
    ''' Closes without touching any item's Value, so check changes made in the list are discarded.
    ''' </summary>
    Private Sub bkCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bkCancel.Click
        Me.Close()
    End Sub

    Private Sub bkOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bkOK.Click
        Dim mLanguage As ellaLia.miItem
        ' Walks by index over pLanguages and assumes the checklist holds the same entries in the
        ' same order, as filled by Load. Each checked entry gets Value "1" and each unchecked one
        ' gets "0".
        For i As Integer = 0 To mApplication.Config.pLanguages.Count - 1
            mLanguage = CType(cbLanguages.Items(i), ellaLia.miItem)
            If cbLanguages.GetItemChecked(i) Then
                mLanguage.Value = "1"
            Else
                mLanguage.Value = "0"
            End If

        Next
        Me.Close()
    End Sub

    Private Sub frmLangs_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim mLanguage As ellaLia.miItem
        LtTitleBar1.Titulo = My.Resources.resTitleIdiomas
        cbLanguages.Items.Clear()
        For i As Integer = 0 To mApplication.Config.pLanguages.Count - 1
            mLanguage = CType(mApplication.Config.pLanguages(i), ellaLia.miItem)
            ' Add returns the new entry's index, which is used to set its check. Only a Value of
            ' exactly "1" shows as checked.
            Dim mIndex As Integer = cbLanguages.Items.Add(mLanguage)
            If mLanguage.Value = "1" Then
                cbLanguages.SetItemChecked(mIndex, True)
            Else
                cbLanguages.SetItemChecked(mIndex, False)
            End If
        Next

    End Sub

    ''' <summary>
    ''' The title bar's close button behaves like Cancel.
    ''' </summary>
    Private Sub LtTitleBar1_btnCerrar(ByVal sender As Object, ByVal e As EventArgs) Handles LtTitleBar1.btnCerrar
        Me.Close()
    End Sub
End Class
