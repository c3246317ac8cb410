Imports torlaRia

Public Class frmLTCertificadocs
    Public hWndApp As IntPtr = IntPtr.Zero

    ' Inicio de la app a través de su ruta
    Public Sub IniciarApp(ByVal nombre As String)
        Dim prcAplicacion As New Process()
        prcAplicacion.StartInfo.FileName = nombre
        prcAplicacion.Start()
        prcAplicacion.WaitForInputIdle()

        ' Esperar que la aplicación cargue completamente
        Do
        Loop Until prcAplicacion.Responding

        ' The window is the main window of the started process; if none is found the handle stays zero and
        ' resizing does nothing.
        hWndApp = prcAplicacion.MainWindowHandle
        prcAplicacion.Dispose()

    End Sub

    ' Asignar el manejador de la ventana de la aplicación al formulario contenedor
    Public Sub CapturarApp(ByVal hWndApp As IntPtr, ByVal nombre As String)
        WinAPI.SetParent(hWndApp, Me.Handle)

        ' Posicionar manejar la ventana en las coordenadas (0,0) y dimensionar
        WinAPI.MoveWindow(hWndApp, 0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height - 4, -1&)

    End Sub

    ' Se debe dimensionar la altura del formulario hijo y ajustar
    ' la ventana al nuevo tamaño
    Private Sub FormContenedor_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' hWndApp>0 hay una aplicación asignada al contenedor
        If hWndApp.ToInt32 > 0 Then

            ' Cambiar el tamaño
            WinAPI.MoveWindow(hWndApp, 0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height - 4, 1&)
        End If

    End Sub

End Class
