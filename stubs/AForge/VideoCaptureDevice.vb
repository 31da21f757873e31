' Stand-in for AForge.Video / AForge.Video.DirectShow (AForge.NET), not its code: one stand-in
' capture device that draws frames (a picture with the time) on its own thread, about 10 a second,
' and the dialog that offers it.
Imports System.Threading

Namespace AForge.Video

    Public Class NewFrameEventArgs
        Inherits EventArgs
        Public Sub New(frame As Bitmap)
            Me.Frame = frame
        End Sub
        Public ReadOnly Property Frame As Bitmap
    End Class

    Public Delegate Sub NewFrameEventHandler(sender As Object, eventArgs As NewFrameEventArgs)

End Namespace

Namespace AForge.Video.DirectShow

    Public Class VideoCaptureDevice
        Public Const MonikerPrueba As String = "@stand-in:camara-de-prueba"
        Private hilo As Thread
        Private detener As Boolean

        ''' <summary>
        ''' The moniker is ignored: this stub always draws its own test frames, whereas AForge opens
        ''' the DirectShow device that the moniker names.
        ''' </summary>
        Public Sub New(deviceMoniker As String)
        End Sub

        Public Event NewFrame As NewFrameEventHandler

        Public Sub Start()
            If hilo IsNot Nothing AndAlso hilo.IsAlive Then Return
            detener = False
            hilo = New Thread(AddressOf Capturar) With {.IsBackground = True}
            hilo.Start()
        End Sub

        ''' <summary>True while the capture thread runs.</summary>
        Public ReadOnly Property IsRunning As Boolean
            Get
                Return hilo IsNot Nothing AndAlso hilo.IsAlive
            End Get
        End Property

        ''' <summary>Stops the thread; no frame arrives after it returns.</summary>
        Public Sub [Stop]()
            detener = True
            If hilo IsNot Nothing AndAlso hilo IsNot Thread.CurrentThread Then hilo.Join(2000)
        End Sub

        ' The frame is disposed once the handlers return, so they keep a clone.
        Private Sub Capturar()
            Dim n = 0
            Do Until detener
                n += 1
                Using bmp As New Bitmap(640, 480), g = Graphics.FromImage(bmp), f As New Font(FontFamily.GenericSansSerif, 28)
                    g.Clear(Color.FromArgb(40, 60, 90))
                    g.FillEllipse(Brushes.Orange, (n * 8) Mod 600, 200, 40, 40)
                    g.DrawString(Date.Now.ToString("HH:mm:ss.f") & "  #" & n, f, Brushes.White, 20, 20)
                    RaiseEvent NewFrame(Me, New NewFrameEventArgs(bmp))
                End Using
                Thread.Sleep(100)
            Loop
        End Sub
    End Class

    ''' <summary>The device-choice dialog; it offers the one stand-in device.</summary>
    Public Class VideoCaptureDeviceForm
        Inherits Form

        Private ReadOnly cbx As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Left = 12, .Top = 12, .Width = 300}

        Public Sub New()
            Text = "Dispositivo de video"
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(324, 80)
            cbx.Items.Add("Cámara de prueba (stand-in)")
            cbx.SelectedIndex = 0
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Left = 156, .Top = 45}
            Dim cancelar As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Left = 237, .Top = 45}
            Controls.AddRange({cbx, ok, cancelar})
            AcceptButton = ok
            CancelButton = cancelar
        End Sub

        Public ReadOnly Property VideoDeviceMoniker As String
        Public ReadOnly Property VideoDevice As VideoCaptureDevice

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            If DialogResult = DialogResult.OK AndAlso cbx.SelectedIndex >= 0 Then
                ' The moniker stored is always MonikerPrueba, whatever the list shows, whereas
                ' AForge's dialog returns the moniker of the device picked from the system's video
                ' inputs.
                _VideoDeviceMoniker = VideoCaptureDevice.MonikerPrueba
                _VideoDevice = New VideoCaptureDevice(VideoDeviceMoniker)
            End If
            MyBase.OnFormClosing(e)
        End Sub
    End Class

End Namespace
