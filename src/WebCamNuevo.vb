Imports AForge.Video
Imports AForge.Video.DirectShow

Public Class WebCamNuevo

    Dim Camera As VideoCaptureDevice
    Dim bmp As Bitmap
    Dim Picture As PictureBox
    Dim contexto As Threading.SynchronizationContext

    ''' <summary>
    ''' This uses the saved device moniker when one exists. Otherwise it asks the user to pick a
    ''' device and saves the choice. It returns False only when that dialog is cancelled.
    ''' </summary>
    Public Function Iniciar(pb As PictureBox) As Boolean
        Picture = pb
        ' Frames are shown through the UI thread that starts the camera.
        contexto = Threading.SynchronizationContext.Current
        Using _formDispositivos = New AForge.Video.DirectShow.VideoCaptureDeviceForm()
            If My.Settings.VideoCaptureDevice.Trim() <> String.Empty Then
                Camera = New VideoCaptureDevice(My.Settings.VideoCaptureDevice)
                AddHandler Camera.NewFrame, AddressOf Captured
                Camera.Start()
                Return True
            ElseIf _formDispositivos.ShowDialog() = DialogResult.OK Then
                My.Settings.VideoCaptureDevice = _formDispositivos.VideoDeviceMoniker
                My.Settings.Save()
                Camera = _formDispositivos.VideoDevice
                AddHandler Camera.NewFrame, AddressOf Captured
                Camera.Start()
                Return True
            Else
                Return False
            End If
        End Using
    End Function

    Public Sub Capturar(pb As PictureBox)
        Picture = pb
        ' Stopping leaves the last received frame in Picture.
        Camera.Stop()
        Picture.Image = Picture.Image
    End Sub

    Public Sub Confirmar(pb As PictureBox)
        Picture = pb
    End Sub

    Public Sub Cancelar()
        Camera.Stop()
    End Sub

    ''' <summary>
    ''' The frame is cloned because AForge disposes it once this handler returns. This handler runs
    ''' on the capture thread, so the clone is shown from the UI thread, where the previous frame
    ''' is disposed; a frame that arrives once the camera has stopped is dropped.
    ''' </summary>
    Private Sub Captured(sender As Object, eventArgs As NewFrameEventArgs)
        Dim frame = CType(eventArgs.Frame.Clone(), Bitmap)
        contexto.Post(Sub(estado)
                          If Not Camera.IsRunning Then
                              frame.Dispose()
                              Return
                          End If
                          Dim anterior = bmp
                          bmp = frame
                          Picture.Image = bmp
                          If anterior IsNot Nothing Then anterior.Dispose()
                      End Sub, Nothing)
    End Sub

End Class
