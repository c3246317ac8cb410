' TextBox of LTBox and the program's forms, with a flat single border drawn in BorderColor.
Public Class LTTextbox
    Inherits TextBox

    Private mBorderColor As Color = Color.Black

    Public Property BorderColor As Color
        Get
            Return mBorderColor
        End Get
        Set(value As Color)
            mBorderColor = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        ' WM_PAINT: the single border is painted over in BorderColor.
        If m.Msg = &HF AndAlso BorderStyle = BorderStyle.FixedSingle AndAlso IsHandleCreated Then
            Using g As Graphics = Graphics.FromHwnd(Handle)
                ControlPaint.DrawBorder(g, ClientRectangle, mBorderColor, ButtonBorderStyle.Solid)
            End Using
        End If
    End Sub
End Class
