<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCPageThumb
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCPageThumb))
        Me.chkPage = New System.Windows.Forms.CheckBox()
        Me.picImg = New System.Windows.Forms.PictureBox()
        CType(Me.picImg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkPage
        '
        resources.ApplyResources(Me.chkPage, "chkPage")
        Me.chkPage.Name = "chkPage"
        Me.chkPage.UseVisualStyleBackColor = True
        '
        'picImg
        '
        Me.picImg.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.picImg.Image = My.Resources.Resources.loadingAnimation
        resources.ApplyResources(Me.picImg, "picImg")
        Me.picImg.Name = "picImg"
        Me.picImg.TabStop = False
        '
        'UCPageThumb
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkPage)
        Me.Controls.Add(Me.picImg)
        Me.DoubleBuffered = True
        Me.Name = "UCPageThumb"
        CType(Me.picImg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picImg As System.Windows.Forms.PictureBox
    Friend WithEvents chkPage As System.Windows.Forms.CheckBox

End Class
