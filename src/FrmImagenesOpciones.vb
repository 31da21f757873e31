' A dialog that collects image options: own or provider code, the provider, whether to keep the
' observation, the conciliated flag and the selected characteristics. Callers set the visible
' sections, the characteristic prefix and the preselected list through IndicarSecciones before
' showing it. Load embeds a dynamic characteristics panel built from that prefix and list and
' resizes the form to fit. Shown then marks the preselected entries. Once the dialog closes, the
' read-only properties expose the choices.
Imports modEntities
Imports modEstilos

Public Class FrmImagenesOpciones
    Protected Cls As New ClsImagenFoto
    Protected FrmCar As FrmCaracteristicasDinam

    ''' <summary>
    ''' Default prefix; Load closes the dialog with OK at once when the prefix is blank or
    ''' whitespace.
    ''' </summary>
    Private prefijoOTipo As String = "IMAGEN."
    Private lstCar As List(Of caracteristica) = New List(Of caracteristica)

    Private Sub FrmImagenesOpciones_Load(sender As Object, e As EventArgs) Handles Me.Load
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)

        btnBuscarProv.Image = My.Resources.Resources.buscar

        rbtCodPropio.Checked = True

        chkObservacion.Checked = pnlObservaciones.Visible

        If pnlCaracteristicas.Visible Then
            ' Load is invoked directly so the panel of FrmCar is built without showing that form;
            ' pnlTodo is then moved into pnlCaracteristicas.
            FrmCar = New FrmCaracteristicasDinam(prefijoOTipo, lstCar, ClsVariablesSesion.Instancia)
            FrmCar.FrmCaracteristicasDinam_Load(FrmCar, Nothing)

            pnlCaracteristicas.Controls.Add(FrmCar.pnlTodo)

            ' Widens both the form and the container by the overflow, e.g. pnlTodo 600 wide in a
            ' 500 container grows each by 100.
            If (FrmCar.pnlTodo.Width > pnlCaracteristicas.Width) Then
                Dim dif = FrmCar.pnlTodo.Width - pnlCaracteristicas.Width
                Me.Width += dif
                pnlCaracteristicas.Width += dif
            End If
            ' Docking comes after widening so the panel fills the enlarged container, and
            ' AutoScroll handles content taller than the capped height.
            FrmCar.pnlTodo.Dock = DockStyle.Fill
            pnlCaracteristicas.AutoScroll = True

        End If

        AdecuarTamanioForm()

        ' A blank prefix makes the dialog return OK without user interaction, so callers read the
        ' default property values.
        If String.IsNullOrWhiteSpace(prefijoOTipo) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub FrmImagenesOpciones_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        'Para que refresque bien el tamaño
        Me.Height += 2
        Me.Width += 2

        ' Runs on Shown so the controls built in Load already exist; with the characteristics
        ' section hidden there are none.
        If Not IsNothing(FrmCar) AndAlso Not IsNothing(lstCar) AndAlso lstCar.Count > 0 Then
            Dim clsCar As New ClsCaracteristica()
            clsCar.lstCaracteristicasSelec = lstCar
            clsCar.setCaracteristicasSeleccionadas(FrmCar.pnlTodo)
        End If
    End Sub

    Public Sub IndicarSecciones(
        ByVal mostrarCodigo As Boolean,
        ByVal mostrarObservacion As Boolean,
        ByVal mostrarCaracteristicas As Boolean,
        Optional ByVal prefijoOTipo As String = "IMAGEN.",
        Optional ByVal lstCar As List(Of caracteristica) = Nothing,
        Optional ByVal mostrarConciliado As Boolean = False
    )
        pnlCodigo.Visible = mostrarCodigo
        pnlObservaciones.Visible = mostrarObservacion
        pnlCaracteristicas.Visible = mostrarCaracteristicas

        ' Inverted on purpose: when conciliado is preset true the panel is hidden and the box
        ' checked, so Conciliado returns true without asking.
        pnlConciliado.Visible = Not mostrarConciliado
        chkConciliado.Checked = mostrarConciliado

        Me.prefijoOTipo = prefijoOTipo
        Me.lstCar = lstCar
        ' Replacing Nothing with an empty list keeps the Count check in Shown from failing.
        If IsNothing(lstCar) Then Me.lstCar = New List(Of caracteristica)
    End Sub

    ''' <summary>
    ''' Grows the characteristics panel to its content height, capped so the lowest bottom of the
    ''' other visible panels plus that height stays within 560. E.g. bottom 200 and content 500 cap
    ''' the height at 360; a 300-high panel then grows by 60, and so does the form.
    ''' </summary>
    Private Sub AdecuarTamanioForm()
        Dim altoActual = 0
        If pnlCodigo.Visible AndAlso pnlCodigo.Bottom > altoActual Then
            altoActual = pnlCodigo.Bottom
        End If
        If pnlObservaciones.Visible AndAlso pnlObservaciones.Bottom > altoActual Then
            altoActual = pnlObservaciones.Bottom
        End If
        If pnlConciliado.Visible AndAlso pnlConciliado.Bottom > altoActual Then
            altoActual = pnlConciliado.Bottom
        End If
        If pnlCaracteristicas.Visible Then

            Dim altoReal = getAltoCar(pnlCaracteristicas)
            If pnlCaracteristicas.Height < altoReal Then

                If altoReal + altoActual > 560 Then altoReal = 560 - altoActual

                Dim dif = altoReal - pnlCaracteristicas.Height
                pnlCaracteristicas.Height = altoReal

                Me.Height += dif
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only SplitContainers add height, without descending into them; other controls just sum their
    ''' children, so a leaf that is not a SplitContainer counts as 0.
    ''' </summary>
    Private Function getAltoCar(ctrl As Control) As Integer
        Dim altoActual = 0
        If ctrl.GetType Is GetType(SplitContainer) Then
            altoActual = ctrl.Height
        Else
            For Each c As Control In ctrl.Controls
                altoActual = altoActual + getAltoCar(c)
            Next
        End If
        Return altoActual
    End Function

    Private Sub pnl_VisibleChanged(sender As Object, e As EventArgs) Handles pnlCodigo.VisibleChanged,
                                                                             pnlObservaciones.VisibleChanged,
                                                                             pnlCaracteristicas.VisibleChanged,
                                                                             pnlProveedor.VisibleChanged

        ' Sets the height absolutely from a base of 150 plus height and top margin of each visible
        ' panel. It fires whenever IndicarSecciones or the code option toggles a panel.
        Dim altoActual = 150
        If pnlCodigo.Visible Then altoActual += pnlCodigo.Height + pnlCodigo.Margin.Top
        If pnlProveedor.Visible Then altoActual += (pnlProveedor.Height + pnlProveedor.Margin.Top)
        If pnlObservaciones.Visible Then altoActual += pnlObservaciones.Height + pnlObservaciones.Margin.Top
        If pnlCaracteristicas.Visible Then altoActual += pnlCaracteristicas.Height + pnlCaracteristicas.Margin.Top

        Me.Height = altoActual

    End Sub

    Private Sub rbtCod_CheckedChanged(sender As Object, e As EventArgs) Handles rbtCodPropio.CheckedChanged, rbtCodProv.CheckedChanged
        ' The provider panel appears only when the provider code option is selected.
        pnlProveedor.Visible = rbtCodProv.Checked
    End Sub

    Private Sub btnConfirmar_Click(sender As Object, e As EventArgs) Handles btnConfirmar.Click
        If ValidateChildren() Then

            ' Clearing the provider makes ProveedorSeleccionado return Nothing whenever the own
            ' code was chosen. DialogResult is set only if validation passes, so a failed
            ' validation keeps the dialog open.
            If Not pnlProveedor.Visible Then
                Cls.Proveedor = Nothing
            End If

            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Public ReadOnly Property Conciliado() As Boolean
        Get
            Return chkConciliado.Checked
        End Get
    End Property

    Public ReadOnly Property UsarCodigoPropio() As Boolean
        Get
            Return rbtCodPropio.Checked
        End Get
    End Property

    Public ReadOnly Property ProveedorSeleccionado() As proveedor
        Get
            Return Cls.Proveedor
        End Get
    End Property

    Public ReadOnly Property GuardarObservacion() As Boolean
        Get
            Return chkObservacion.Checked
        End Get
    End Property

    Public ReadOnly Property getLstCaracteristicas() As List(Of caracteristica)
        Get
            ' With the characteristics section hidden FrmCar is never created, so callers get an
            ' empty list rather than Nothing.
            If Not IsNothing(FrmCar) Then
                Return FrmCar.getCaracteristicasSeleccionadas()
            Else
                Return New List(Of caracteristica)
            End If
        End Get
    End Property
End Class
