<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.cbOneColumn = New System.Windows.Forms.CheckBox()
        Me.cbDictionary = New System.Windows.Forms.CheckBox()
        Me.cbCorrectMixed = New System.Windows.Forms.CheckBox()
        Me.edPDFDPI = New System.Windows.Forms.TextBox()
        Me.label8 = New System.Windows.Forms.Label()
        Me.edTextQual = New System.Windows.Forms.TextBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.edBinThreshold = New System.Windows.Forms.TextBox()
        Me.label7 = New System.Windows.Forms.Label()
        Me.edDisabledChars = New System.Windows.Forms.TextBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.edEnabledChars = New System.Windows.Forms.TextBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.cbBinTwice = New System.Windows.Forms.CheckBox()
        Me.cbFastMode = New System.Windows.Forms.CheckBox()
        Me.cbGrayMode = New System.Windows.Forms.CheckBox()
        Me.cbRemoveLines = New System.Windows.Forms.CheckBox()
        Me.cbImgNoiseFilter = New System.Windows.Forms.CheckBox()
        Me.cbRotation = New System.Windows.Forms.CheckBox()
        Me.cbDeskew = New System.Windows.Forms.CheckBox()
        Me.cbZonesInversion = New System.Windows.Forms.CheckBox()
        Me.cbImgInversion = New System.Windows.Forms.CheckBox()
        Me.cbFindBarcodes = New System.Windows.Forms.CheckBox()
        Me.bkCancel = New System.Windows.Forms.Button()
        Me.bkOK = New System.Windows.Forms.Button()
        Me.label3 = New System.Windows.Forms.Label()
        Me.LtTitleBar1 = New LanbeDor.LTTitleBar()
        Me.SuspendLayout()
        '
        'cbOneColumn
        '
        resources.ApplyResources(Me.cbOneColumn, "cbOneColumn")
        Me.cbOneColumn.Name = "cbOneColumn"
        Me.cbOneColumn.UseVisualStyleBackColor = True
        '
        'cbDictionary
        '
        resources.ApplyResources(Me.cbDictionary, "cbDictionary")
        Me.cbDictionary.Name = "cbDictionary"
        Me.cbDictionary.UseVisualStyleBackColor = True
        '
        'cbCorrectMixed
        '
        resources.ApplyResources(Me.cbCorrectMixed, "cbCorrectMixed")
        Me.cbCorrectMixed.Name = "cbCorrectMixed"
        Me.cbCorrectMixed.UseVisualStyleBackColor = True
        '
        'edPDFDPI
        '
        resources.ApplyResources(Me.edPDFDPI, "edPDFDPI")
        Me.edPDFDPI.Name = "edPDFDPI"
        '
        'label8
        '
        resources.ApplyResources(Me.label8, "label8")
        Me.label8.Name = "label8"
        '
        'edTextQual
        '
        resources.ApplyResources(Me.edTextQual, "edTextQual")
        Me.edTextQual.Name = "edTextQual"
        '
        'label6
        '
        resources.ApplyResources(Me.label6, "label6")
        Me.label6.Name = "label6"
        '
        'edBinThreshold
        '
        resources.ApplyResources(Me.edBinThreshold, "edBinThreshold")
        Me.edBinThreshold.Name = "edBinThreshold"
        '
        'label7
        '
        resources.ApplyResources(Me.label7, "label7")
        Me.label7.Name = "label7"
        '
        'edDisabledChars
        '
        resources.ApplyResources(Me.edDisabledChars, "edDisabledChars")
        Me.edDisabledChars.Name = "edDisabledChars"
        '
        'label5
        '
        resources.ApplyResources(Me.label5, "label5")
        Me.label5.Name = "label5"
        '
        'edEnabledChars
        '
        resources.ApplyResources(Me.edEnabledChars, "edEnabledChars")
        Me.edEnabledChars.Name = "edEnabledChars"
        '
        'label4
        '
        resources.ApplyResources(Me.label4, "label4")
        Me.label4.Name = "label4"
        '
        'cbBinTwice
        '
        resources.ApplyResources(Me.cbBinTwice, "cbBinTwice")
        Me.cbBinTwice.Name = "cbBinTwice"
        Me.cbBinTwice.UseVisualStyleBackColor = True
        '
        'cbFastMode
        '
        resources.ApplyResources(Me.cbFastMode, "cbFastMode")
        Me.cbFastMode.Name = "cbFastMode"
        Me.cbFastMode.UseVisualStyleBackColor = True
        '
        'cbGrayMode
        '
        resources.ApplyResources(Me.cbGrayMode, "cbGrayMode")
        Me.cbGrayMode.Name = "cbGrayMode"
        Me.cbGrayMode.UseVisualStyleBackColor = True
        '
        'cbRemoveLines
        '
        resources.ApplyResources(Me.cbRemoveLines, "cbRemoveLines")
        Me.cbRemoveLines.Name = "cbRemoveLines"
        Me.cbRemoveLines.UseVisualStyleBackColor = True
        '
        'cbImgNoiseFilter
        '
        resources.ApplyResources(Me.cbImgNoiseFilter, "cbImgNoiseFilter")
        Me.cbImgNoiseFilter.Name = "cbImgNoiseFilter"
        Me.cbImgNoiseFilter.UseVisualStyleBackColor = True
        '
        'cbRotation
        '
        resources.ApplyResources(Me.cbRotation, "cbRotation")
        Me.cbRotation.Name = "cbRotation"
        Me.cbRotation.UseVisualStyleBackColor = True
        '
        'cbDeskew
        '
        resources.ApplyResources(Me.cbDeskew, "cbDeskew")
        Me.cbDeskew.Name = "cbDeskew"
        Me.cbDeskew.UseVisualStyleBackColor = True
        '
        'cbZonesInversion
        '
        resources.ApplyResources(Me.cbZonesInversion, "cbZonesInversion")
        Me.cbZonesInversion.Name = "cbZonesInversion"
        Me.cbZonesInversion.UseVisualStyleBackColor = True
        '
        'cbImgInversion
        '
        resources.ApplyResources(Me.cbImgInversion, "cbImgInversion")
        Me.cbImgInversion.Name = "cbImgInversion"
        Me.cbImgInversion.UseVisualStyleBackColor = True
        '
        'cbFindBarcodes
        '
        resources.ApplyResources(Me.cbFindBarcodes, "cbFindBarcodes")
        Me.cbFindBarcodes.Name = "cbFindBarcodes"
        Me.cbFindBarcodes.UseVisualStyleBackColor = True
        '
        'bkCancel
        '
        Me.bkCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        resources.ApplyResources(Me.bkCancel, "bkCancel")
        Me.bkCancel.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.bkCancel.Name = "bkCancel"
        Me.bkCancel.UseVisualStyleBackColor = False
        '
        'bkOK
        '
        Me.bkOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        resources.ApplyResources(Me.bkOK, "bkOK")
        Me.bkOK.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.bkOK.Name = "bkOK"
        Me.bkOK.UseVisualStyleBackColor = False
        '
        'label3
        '
        Me.label3.ForeColor = System.Drawing.Color.Red
        resources.ApplyResources(Me.label3, "label3")
        Me.label3.Name = "label3"
        '
        'LtTitleBar1
        '
        Me.LtTitleBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(109, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.LtTitleBar1.BotonCerrar = True
        Me.LtTitleBar1.BotonMaximizar = False
        Me.LtTitleBar1.BotonMinimizar = False
        resources.ApplyResources(Me.LtTitleBar1, "LtTitleBar1")
        Me.LtTitleBar1.Icono = Nothing
        Me.LtTitleBar1.Name = "LtTitleBar1"
        Me.LtTitleBar1.Titulo = "Opciones OCR"
        '
        'frmOptions
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.cbOneColumn)
        Me.Controls.Add(Me.cbDictionary)
        Me.Controls.Add(Me.cbCorrectMixed)
        Me.Controls.Add(Me.edPDFDPI)
        Me.Controls.Add(Me.label8)
        Me.Controls.Add(Me.edTextQual)
        Me.Controls.Add(Me.label6)
        Me.Controls.Add(Me.edBinThreshold)
        Me.Controls.Add(Me.label7)
        Me.Controls.Add(Me.edDisabledChars)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.edEnabledChars)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.cbBinTwice)
        Me.Controls.Add(Me.cbFastMode)
        Me.Controls.Add(Me.cbGrayMode)
        Me.Controls.Add(Me.cbRemoveLines)
        Me.Controls.Add(Me.cbImgNoiseFilter)
        Me.Controls.Add(Me.cbRotation)
        Me.Controls.Add(Me.cbDeskew)
        Me.Controls.Add(Me.cbZonesInversion)
        Me.Controls.Add(Me.cbImgInversion)
        Me.Controls.Add(Me.cbFindBarcodes)
        Me.Controls.Add(Me.bkCancel)
        Me.Controls.Add(Me.bkOK)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.LtTitleBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents cbOneColumn As System.Windows.Forms.CheckBox
    Private WithEvents cbDictionary As System.Windows.Forms.CheckBox
    Private WithEvents cbCorrectMixed As System.Windows.Forms.CheckBox
    Private WithEvents edPDFDPI As System.Windows.Forms.TextBox
    Private WithEvents label8 As System.Windows.Forms.Label
    Private WithEvents edTextQual As System.Windows.Forms.TextBox
    Private WithEvents label6 As System.Windows.Forms.Label
    Private WithEvents edBinThreshold As System.Windows.Forms.TextBox
    Private WithEvents label7 As System.Windows.Forms.Label
    Private WithEvents edDisabledChars As System.Windows.Forms.TextBox
    Private WithEvents label5 As System.Windows.Forms.Label
    Private WithEvents edEnabledChars As System.Windows.Forms.TextBox
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents cbBinTwice As System.Windows.Forms.CheckBox
    Private WithEvents cbFastMode As System.Windows.Forms.CheckBox
    Private WithEvents cbGrayMode As System.Windows.Forms.CheckBox
    Private WithEvents cbRemoveLines As System.Windows.Forms.CheckBox
    Private WithEvents cbImgNoiseFilter As System.Windows.Forms.CheckBox
    Private WithEvents cbRotation As System.Windows.Forms.CheckBox
    Private WithEvents cbDeskew As System.Windows.Forms.CheckBox
    Private WithEvents cbZonesInversion As System.Windows.Forms.CheckBox
    Private WithEvents cbImgInversion As System.Windows.Forms.CheckBox
    Private WithEvents cbFindBarcodes As System.Windows.Forms.CheckBox
    Private WithEvents bkCancel As System.Windows.Forms.Button
    Private WithEvents bkOK As System.Windows.Forms.Button
    Private WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents LtTitleBar1 As LanbeDor.LTTitleBar
End Class
