Imports System.Drawing.Imaging
Imports System.IO

Public Class frmLoad

    Public mApplicationDlg As Application = Nothing

    Public Sub New(ByVal oApplication As Application)
        InitializeComponent()
        mApplicationDlg = oApplication
    End Sub

    Private Sub frmLoad_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Try

            ' Ruta is joined without a separator, so it must already end with one. Any failure
            ' here, including an unknown culture name in the file, falls back to es-ES.
            If IO.File.Exists(mApplicationDlg.mApplication.Config.Ruta & "ConfigLangInstall.txt") Then

                Dim strpath As String = mApplicationDlg.mApplication.Config.Ruta & "ConfigLangInstall.txt"
                Dim sr As System.IO.StreamReader = New StreamReader(strpath)
                Dim strLang As String = sr.ReadToEnd()
                sr.Close()

                mApplicationDlg.pLangSelected = strLang
                My.Application.ChangeUICulture(strLang)

            Else
                mApplicationDlg.pLangSelected = "es-ES"
                My.Application.ChangeUICulture("es-ES")
            End If

        Catch ex As Exception
            mApplicationDlg.pLangSelected = "es-ES"
            My.Application.ChangeUICulture("es-ES")
        End Try

        Dim m_FI As FileInfo
        m_FI = New FileInfo(mApplicationDlg.pRuta & "\loading.gif")

        ' The animation is written out from resources only when the file is missing, and reused on
        ' later runs; the Bitmap keeps this file open while it lives.
        If Not m_FI.Exists Then
            My.Resources.progress.Save(mApplicationDlg.pRuta & "\loading.gif", ImageFormat.Gif)
        End If

        _AnimatedGif = New Bitmap(mApplicationDlg.pRuta & "\loading.gif")
        PlayGIF()

    End Sub

    ' Declare a variable to store the currently loaded gif
    Dim _AnimatedGif As Bitmap

    ' Declare a variable to store the state of animating
    Dim m_IsAnimating As Boolean

    ' Property to set / get gif animation
    Public Property IsAnimating() As Boolean
        Get
            Return m_IsAnimating
        End Get

        Set(ByVal value As Boolean)
            m_IsAnimating = value
        End Set
    End Property

    ' Method to begin the animating of a gif image
    Private Sub PlayGIF()

        ' Begin the animation only once.
        If m_IsAnimating = False Then
            ' The guard stops a second handler being registered if PlayGIF runs again.
            ImageAnimator.Animate(_AnimatedGif, New EventHandler(AddressOf OnFrameChanged))

            ' Set the m_IsAnimating to true since the gif is 
            ' currently being animating.
            m_IsAnimating = True
        End If
    End Sub

    ' Method to get the next frame in the gif and update
    Private Sub OnFrameChanged(ByVal o As Object, ByVal e As EventArgs)

        Try

            ' Clearing IsAnimating only stops the drawing; the animator keeps raising this event.
            ' Errors are swallowed, so a failed draw just skips one frame.
            If (m_IsAnimating = True) Then
                ImageAnimator.UpdateFrames()

                ' Draw the next frame in the animation.
                Dim g As Graphics = PictureBox1.CreateGraphics
                g.DrawImage(_AnimatedGif, New Point(0, 0))
                g.Dispose()
            End If

        Catch ex As Exception

        End Try
    End Sub

End Class
