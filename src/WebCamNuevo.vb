Imports AForge.Video
Imports AForge.Video.DirectShow

Public Class WebCamNuevo

    Dim Camera As VideoCaptureDevice
    Dim bmp As Bitmap
    Dim Picture As PictureBox

    ''' <summary>
    ''' This uses the saved device moniker when one exists. Otherwise it asks the user to pick a
    ''' device and saves the choice. It returns False only when that dialog is cancelled.
    ''' </summary>
    Public Function Iniciar(pb As PictureBox) As Boolean
        Picture = pb
        Dim _formDispositivos = New AForge.Video.DirectShow.VideoCaptureDeviceForm()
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
    ''' on the capture thread.
    ''' </summary>
    Private Sub Captured(sender As Object, eventArgs As NewFrameEventArgs)
        bmp = CType(eventArgs.Frame.Clone(), Bitmap)
        Picture.Image = CType(eventArgs.Frame.Clone(), Bitmap)
    End Sub

End Class
