' Builds a panel of characteristic controls for one prefix or type, marks the ones already chosen,
' and hands the edited selection back. The constructor gives Cls the active characteristics for
' that prefix plus any chosen ones not among them. Load styles the form and draws the controls,
' Shown then marks the selection, and getCaracteristicasSeleccionadas reads the panel back into
' Cls.lstCaracteristicasSelec. A validation failure or an error event from Cls brings
' tbpCaracteristicas to the front.
Imports modEntities
Imports modEstilos

Public Class FrmCaracteristicasDinam
    ''' <summary>
    ''' Holds both lists used by every method; WithEvents lets OcurrioError handle its error event.
    ''' </summary>
    Private WithEvents Cls As New ClsCaracteristica
    Dim prefijoOTipo As String
    Dim anchoPanel As Integer


    Public Sub New(prefijoOTipo As String, ByVal lstCaracteristicasSelec As List(Of caracteristica), ClsVarSes As ClsVariablesSesion)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        ClsVariablesSesion.Instancia = ClsVarSes

        Me.prefijoOTipo = prefijoOTipo.ToUpper
        'Devuelve las caracteristicas que puede seleccionar
        Cls.lstCaracteristica = ClsEnumerados.Instancia.lstCaracteristicaActivas.FindAll(Function(x) x.vPrefijoOTipo.Trim.ToUpper = prefijoOTipo.Trim.ToUpper)
        'Agrega las caracteristicas seleccionadas
        Dim auxLstCaracteristicasSelec As List(Of caracteristica) = lstCaracteristicasSelec.FindAll(Function(x) Cls.lstCaracteristica.Exists(Function(y) y.id = x.id) = False)
        Cls.lstCaracteristica.AddRange(auxLstCaracteristicasSelec)
        ' The caller's list object is kept, so later reads fill that same list.
        Cls.lstCaracteristicasSelec = lstCaracteristicasSelec
    End Sub

    Public Sub setAnchoPanel(ancho As Integer)
        Me.anchoPanel = ancho
    End Sub

    Public Sub FrmCaracteristicasDinam_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Me.SuspendLayout()
        ClsEstilo.AplicarEstilo(Me, ClsVariablesSesion.Instancia)
        ' anchoPanel stays 0 unless setAnchoPanel is called before Load, in which case the panel
        ' keeps its designer docking.
        If anchoPanel > 0 Then
            pnlTodo.Dock = DockStyle.None
            pnlTodo.Width = anchoPanel
        End If

        'Coloca las caracteristicas dentro del panel
        Cls.DibujarCaracteristicas(pnlTodo)

        AdecuarTamanioForm()


        'Si es cliente y solo lectura, pone todo en solo lectura
        If prefijoOTipo.ToUpper.Contains("CLIENTE.") AndAlso
                CBool(parametro.GetValor("CARACTERISTICAS DE CLIENTE SOLO LECTURA",
                "0",
                "Indica si el sistema coloca por defecto como Solo Lectura las caracteristicas en el abm de cliente, y sólo usuarios autorizados pueden modificar.",
                ClsEnumerados.Acceso.Admin,
                "INTERNO")) Then
            ' Reached only for a prefix containing "CLIENTE." with the read-only parameter on;
            ' users lacking this authorization get every panel child set read-only.
            If Not usuario_autorizado.EstaAutorizado("MODIFICAR CARACTERISTICAS DE CLIENTE", "Permite al usuario cargar o modificar las características de un cliente.", ClsEnumerados.Acceso.Usuario) Then
                'Pone todo en solo lectura 
                ClsEstilo.SoloLecturaHijos(Me.pnlTodo.Controls)
            End If
        End If

        Me.ResumeLayout(False)
    End Sub

    Public Sub FrmCaracteristicasDinam_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' Marking runs on Shown, after Load has drawn the controls it sets.
        setCaracteristicasSeleccionadas()
    End Sub

    Private Sub AdecuarTamanioForm()

    End Sub

    Public Sub setCaracteristicasSeleccionadas()
        Me.SuspendLayout()
        Cls.setCaracteristicasSeleccionadas(pnlTodo)
        Me.ResumeLayout(False)
    End Sub

    Private Sub OcurrioError(ByRef sender As Object) Handles Cls.OcurrioError
        DirectCast(tbpCaracteristicas.Parent, TabControl).SelectedTab = tbpCaracteristicas
    End Sub

    Public Function getCaracteristicasSeleccionadas() As List(Of caracteristica)
        ' The panel is read into Cls first, so the returned list reflects the current edits.
        Cls.getCaracteristicasSeleccionadas(pnlTodo)
        Return Cls.lstCaracteristicasSelec
    End Function

    Private Sub btnProbar_Click(sender As System.Object, e As System.EventArgs) Handles btnProbar.Click
        getCaracteristicasSeleccionadas()

        Dim mensaje As String = ""
        For Each c As caracteristica In Cls.lstCaracteristicasSelec
            ' One line per chosen entry, type then description.
            mensaje &= c.tipo & " | " & c.descripcion & vbCrLf
        Next
        MessageBox.Show(mensaje)
    End Sub

    Private validandoTab As Boolean
    Private Sub tbcCaracteristicas_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbcCaracteristicas.Validating
        ' Brings the tab to the front so the field that failed validation is visible.
        ' ValidateChildren validates this tab control too; the nested call returns at once.
        If validandoTab Then Return
        validandoTab = True
        If ValidateChildren() = False Then
            DirectCast(tbpCaracteristicas.Parent, TabControl).SelectedTab = tbpCaracteristicas
        End If
        validandoTab = False
    End Sub
End Class
