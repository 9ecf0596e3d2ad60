Imports System.Windows.Forms
Imports ActiveXtender11

''' <summary>
''' Plays the host's part for a test, as the example does: a case with a feed (25 C, 200 kPa,
''' 100 kgmole/h, mole fractions 0.3 and 0.7) and the empty streams S2 and S3, and the extension
''' added to it as an operation hosting the sample splitter.
''' </summary>
Friend Class TestCase
    Public ReadOnly SimCase As HYSYS.SimulationCase
    Public ReadOnly Container As HYSYS.ExtnUnitOperationContainer
    Public ReadOnly Extension As ActiveXtension

    Public Sub New(Optional ByVal buildNumber As Integer = 0)
        SimCase = New HYSYS.SimulationCase(New HYSYS.FluidPackage("Peng-Robinson", New String() {"Methane", "Ethane"}), buildNumber)
        Dim feed As HYSYS.ProcessStream = SimCase.Flowsheet.AddMaterialStream("Feed")
        feed.Temperature.SetValue(25, "C")
        feed.Pressure.SetValue(200, "kPa")
        feed.MolarFlow.SetValue(100, "kgmole/h")
        feed.MolarFractions.Values = New Double() {0.3, 0.7}
        SimCase.Flowsheet.AddMaterialStream("S2")
        SimCase.Flowsheet.AddMaterialStream("S3")
        Container = NewContainer()
        Extension = AddExtension(Container, False)
    End Sub

    ''' <summary>
    ''' Feed, S2 and S3 on the ports Feed, Product1 and Product2, through the member the form uses.
    ''' </summary>
    Public Sub ConnectAll()
        Extension.Connect("Inlet", "Material", "Feed", "Feed")
        Extension.Connect("Outlet", "Material", "Product1", "S2")
        Extension.Connect("Outlet", "Material", "Product2", "S3")
    End Sub

    Public Function NewContainer() As HYSYS.ExtnUnitOperationContainer
        Dim c As New HYSYS.ExtnUnitOperationContainer(SimCase.Flowsheet, IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ActiveXtender11.EDF"))
        c.FindVariable("extensionProgID").Variable.Value = "CapeSample.Splitter"
        Return c
    End Function

    Public Shared Function AddExtension(ByVal c As HYSYS.ExtnUnitOperationContainer, ByVal recalling As Boolean) As ActiveXtension
        Dim x As HYSYS.ExtnUnitOperation = CreateObject("ActiveXtender11.ActiveXtension")
        c.Extension = x
        x.Initialize(c, recalling)
        Return x
    End Function

    Public ReadOnly Property Unit() As CapeSample.Splitter
        Get
            Return Extension.capeunit.getUnit()
        End Get
    End Property

    Public Function Port(ByVal name As String) As CAPEOPEN.ICapeUnitPort
        Return CType(Unit.ports, CAPEOPEN.ICapeCollection).Item(name)
    End Function

    Public Function Param(ByVal name As String) As CAPEOPEN.ICapeParameter
        Return CType(Unit.parameters, CAPEOPEN.ICapeCollection).Item(name)
    End Function

    ''' <summary>
    ''' What the extension tells the host in StatusQuery, as "level: text | level: text".
    ''' </summary>
    Public Function Status() As String
        Dim s As New HYSYS.ObjectStatus
        CType(Extension, HYSYS.ExtnUnitOperation).StatusQuery(s)
        Return String.Join(" | ", s.Conditions.Select(Function(c) c.Key.ToString() & ": " & c.Value))
    End Function

    Public Function Stream(ByVal name As String) As HYSYS.ProcessStream
        Return SimCase.Flowsheet.Streams.Item(name)
    End Function

    ''' <summary>
    ''' Opens the configuration view as the host does and runs the action on the form while it is
    ''' shown; a form still open afterwards is hidden, which ends the view.
    ''' </summary>
    Public Sub WithView(ByVal action As Action(Of frmConfigureUnit))
        WhenShown(Of frmConfigureUnit)(action)
        Extension.View()
        RethrowFailure()
    End Sub

    Private Shared m_failure As Exception

    ''' <summary>
    ''' Runs the action on the next form of type T to be shown, from the form's own message loop.
    ''' </summary>
    Public Shared Sub WhenShown(Of T As Form)(ByVal action As Action(Of T), Optional ByVal which As Func(Of T, Boolean) = Nothing)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                Dim frm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso (which Is Nothing OrElse which(f)))
                If frm Is Nothing Then Return
                timer.Stop()
                timer.Dispose()
                Try
                    action(frm)
                Catch ex As Exception
                    If m_failure Is Nothing Then m_failure = ex
                End Try
                If frm.Visible Then frm.Hide()
            End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Answers the next message box with the button of that text.
    ''' </summary>
    Public Shared Sub AnswerMessageBox(ByVal answer As String)
        WhenShown(Of Form)(Sub(box)
                               Dim button As Button = box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = answer)
                               ' Mono leaves the box undisposed; owned, its finalizer would lay out the
                               ' owner after the fonts are gone.
                               box.Owner = Nothing
                               button.PerformClick()
                           End Sub, Function(f) f.GetType().Name.Contains("MessageBox"))
    End Sub

    Public Shared Sub RethrowFailure()
        Dim failure As Exception = m_failure
        m_failure = Nothing
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>
    ''' Raises one of the control's events (OnClick, OnKeyPress, OnKeyDown ...) as the user's
    ''' mouse or keyboard does.
    ''' </summary>
    Public Shared Sub Raise(ByVal ctl As Control, ByVal onEvent As String, ByVal args As EventArgs)
        ctl.GetType().GetMethod(onEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ctl, New Object() {args})
    End Sub

    ''' <summary>
    ''' Clicks the cell of the grid.
    ''' </summary>
    Public Shared Sub ClickCell(ByVal grid As DataGridView, ByVal row As Integer, ByVal col As Integer)
        grid.CurrentCell = grid.Rows(row).Cells(col)
        Raise(grid, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Clicks the value cell of the grid on the tab, types the text into the combo and presses
    ''' Enter.
    ''' </summary>
    Public Shared Sub EnterInCell(ByVal frm As frmConfigureUnit, ByVal tab As Integer, ByVal row As Integer, ByVal text As String)
        frm.SSTab1.SelectedIndex = tab
        ClickCell(If(tab = 0, frm.fgConnections, frm.fgVariables), row, If(tab = 0, 3, 5))
        frm.cboEntries.Text = text
        Raise(frm.cboEntries, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
    End Sub

    Public Shared Function Column(ByVal grid As DataGridView, ByVal col As Integer) As String()
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) Convert.ToString(r.Cells(col).Value)).ToArray()
    End Function
End Class
