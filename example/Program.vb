''' <summary>
''' The host's part and no more: a case whose fluid package has two compounds, a feed stream and two
''' empty product streams, the extension added as an operation, viewed, solved and removed.
''' </summary>
Module Program
    ''' <summary>
    ''' The compounds are listed here in the same order as the two entries of the mole-fraction
    ''' array set below.
    ''' </summary>
    Sub Main()
        Dim package As New HYSYS.FluidPackage("Peng-Robinson", New String() {"Methane", "Ethane"})
        Dim simCase As New HYSYS.SimulationCase(package)
        Dim feed As HYSYS.ProcessStream = simCase.Flowsheet.AddMaterialStream("Feed")
        feed.Temperature.SetValue(25, "C")
        feed.Pressure.SetValue(200, "kPa")
        feed.MolarFlow.SetValue(100, "kgmole/h")
        feed.MolarFractions.Values = New Double() {0.3, 0.7}
        ' S2 and S3 get no conditions, so the loop below prints them as not known unless the solve
        ' fills them.
        simCase.Flowsheet.AddMaterialStream("S2")
        simCase.Flowsheet.AddMaterialStream("S3")

        ' The host loads the extension's library and reads its definition file.
        Dim library As Reflection.Assembly = Reflection.Assembly.Load("ActiveXtender11")
        Dim definition As String = IO.Path.Combine(IO.Path.GetDirectoryName(library.Location), "ActiveXtender11.EDF")
        Dim container As New HYSYS.ExtnUnitOperationContainer(simCase.Flowsheet, definition)
        ' The value is the ProgId that CapeSample.Splitter declares, so it names the unit the
        ' extension is to host.
        container.FindVariable("extensionProgID").Variable.Value = "CapeSample.Splitter"
        ' CreateObject makes the extension by its COM name. The extension is handed to the
        ' container before Initialize receives that same container.
        Dim extension As HYSYS.ExtnUnitOperation = CreateObject("ActiveXtender11.ActiveXtension")
        container.Extension = extension
        extension.Initialize(container, False)
        Console.WriteLine("Operation " & container.Name & " hosts " & container.FindVariable("extensionProgID").Variable.Value)

        extension.View()
        extension.Execute(False)

        ' Every stream is listed, the feed included. A stream whose molar flow is not known is
        ' printed as not known instead of with its values.
        For Each name As String In simCase.Flowsheet.Streams.Names
            Dim s As HYSYS.ProcessStream = simCase.Flowsheet.Streams.Item(name)
            If s.MolarFlow.IsKnown Then
                Console.WriteLine(name & ": " & s.MolarFlow.GetValue("kgmole/h") & " kgmole/h, " & s.Temperature.GetValue("C") & " C, " & _
                                  s.Pressure.GetValue("kPa") & " kPa, mole fractions " & String.Join(" ", CType(s.MolarFractions.Values, Double())))
            Else
                Console.WriteLine(name & ": not known")
            End If
        Next
        ' StatusQuery fills the new ObjectStatus, whose Conditions pair each status level with its
        ' message.
        Dim status As New HYSYS.ObjectStatus
        extension.StatusQuery(status)
        For Each condition As KeyValuePair(Of HYSYS.StatusLevel_enum, String) In status.Conditions
            Console.WriteLine("Status " & condition.Key.ToString() & ": " & condition.Value)
        Next
        Console.WriteLine("Trace:")
        For Each line As String In simCase.TraceLines
            Console.WriteLine("  " & line)
        Next
        extension.Terminate()
    End Sub
End Module
