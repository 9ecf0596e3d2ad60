Option Strict Off
Option Explicit On

Imports HYSYS
Imports MSXML2
Imports CAPEOPEN
Imports STDMATCOLib
Imports COIdentifiers

Imports COGentCOMLibrary
Namespace ActiveXtender11
Module COGents
    ''' <summary>
    ''' Row indexes of the port matrix. PortMatrixFluidName is the largest, so the matrix has four
    ''' rows, 0 to 3.
    ''' </summary>
    Public Enum PortMatrix_enum
        PortMatrixPortName = 0
        PortMatrixDir = 1
        PortMatrixType = 2
        PortMatrixFluidName = 3
    End Enum
    Public Enum Monitoring_Enum
        monNo
        monYes
        monOnlyFailed
    End Enum

    Public Sub COGents_InterpretNotification(ByRef msg As String, ByRef ActX As ActiveXtension)
        '*********************************************************************************
        'COGents_InterpretNotification is a subroutine to interpret notification messages
        'sent back by HYSYS
        '*********************************************************************************
        
        Dim EDFConfig As InternalTextVariable = findVariable(ActX.hContainer, "EDFConfig").Variable
        
        ' "RDATAOnto" needs its own Case. It neither starts with "WDATA" nor equals "RDATA", so
        ' the Else branch would otherwise raise error 100 for it.
        Select Case msg
            
            Case "RDATAOnto"
            
            Case Else
                ' A result of 1 means msg begins with "WDATA", compared case-insensitively, so
                ' "wdata..." matches too.
                If InStr(1, msg, "WDATA", CompareMethod.Text) = 1 Then
                    'WDATA passes on changes in Variables located outside the COGent
                    'so here the USER paased EDF config is read
                    'connection to the flowsheet
                    ' Strips the prefix: "WDATAFeed" gives "Feed".
                    EDFConfig.Value = WDATA(ActX, Right(msg, Len(msg) - Len("WDATA")))
                
                ElseIf msg = "RDATA" Then
                    'RDATA reports changes of properties from the unit's kernel to HYSYS
                    'which means variables are exposed to HYSYS and can be read
                    'here the new EDF config will be stored for the next WDATA
                   RDATA(EDFConfig, ActX)
                
                ElseIf sameId(msg, "DisconnectPort") Then
                    ' The parentheses pass a copy of Value, so WDATA cannot write back into
                    ' EDFConfig through its ByRef parameter.
                    disconnectPorts(WDATA(ActX, (EDFConfig.Value)), ActX) 'fetch the latest info from X = connect here
                ElseIf msg = "Notify" Then
                    Dim listener As CapeMonitoring
                    ' The constructor already attaches to the agent, and InitPMEListener attaches
                    ' a second time.
                    listener = New CapeMonitoring()
                    listener.InitPMEListener()
                    ActX.capeunit.myMonitoring = listener
                ElseIf msg = "NotifyEnd" Then
                Else
                    ' Any message not handled above raises error 100 with source "Unit socket".
                    ' "NotifyEnd" is accepted and ignores nothing.
                    Err.Raise(100, "Unit socket", "notification message " & msg & " is not valid")
                End If
                
        End Select
    End Sub


    ''' <summary>
    ''' Builds "&lt;?xml version='1.0'?&gt;&lt;unit&gt;&lt;ports&gt;...&lt;/ports&gt;&lt;/unit&gt;" with one
    ''' &lt;port&gt; element a port, carrying the attributes XMLStringToMatrix reads (portName,
    ''' direction, portType, nameOfFluid). ports_count() is read once, as the loop bound.
    ''' </summary>
    Private Function WDATA(ByRef ActX As ActiveXtension, Optional ByRef portName As String = "") As String
        '*********************************************************************************
        'WDATA is a function to pass changes in variables concerning the unit to COGent.dll
        'i.e. creation of a new port, disconnecting any port
        '*********************************************************************************
        WDATA = "<?xml version='1.0'?>"
        WDATA = WDATA & "<unit>"
        'first the ports
        '***************
        WDATA = WDATA & "<ports>"
        Dim i As Integer
        Dim port As Object
        For i = 1 To ActX.ports_count()
            port = CType(ActX.capeunit.ports, ICapeCollection).Item(i)
            WDATA = WDATA & "<port portName='" & System.Security.SecurityElement.Escape(getCOIdName(port)) & _
                "' direction='" & portDirectionName(port.direction) & "' portType='" & ActX.portTypeName(port.portType) & _
                "' nameOfFluid='" & System.Security.SecurityElement.Escape(ActX.connectedStreamName(port)) & "'/>"
        Next
        WDATA = WDATA & "</ports>"
        WDATA = WDATA & "</unit>"

    End Function
    ''' <summary>
    ''' Each child of &lt;ports&gt; becomes one column, in document order. If there is no
    ''' &lt;ports&gt; element, numPorts and XMLMatrix are left unchanged. If there are several, the
    ''' last one wins.
    ''' </summary>
    Private Sub XMLStringToMatrix(ByRef content As String, ByRef numPorts As Integer, ByRef XMLMatrix(,) As String)
        Dim i As Integer
        '*********************************************************************************
        'XMLSringToMatrix is a sub to decode the EDF config read in form a DOM document
        'and to extract elementwise the ports and store them in a matrix together with the
        'connection specs
        '*********************************************************************************

        Dim doc As DOMDocument60
        doc = New DOMDocument60
        doc.loadXML(content)
        ' <unit nameOfUnit="Mixer"> ... </unit>
        Dim child As IXMLDOMElement
        Dim portElement As IXMLDOMElement
        Dim portsChild As IXMLDOMNodeList
        For Each child In doc.documentElement.childNodes
            'of the childNodes the <ports> -tag is extracted
            If child.nodeName = "ports" Then
                portsChild = child.childNodes
                numPorts = portsChild.length
                ' With three port elements the matrix runs (0 To 3, 0 To 2). With none, the upper
                ' bound is -1 and the second dimension is empty.
                ReDim XMLMatrix(0 To PortMatrix_enum.PortMatrixFluidName, 0 To numPorts - 1)
                i = 0
                For Each portElement In portsChild
                    ' A port without a direction keeps Nothing in its column. i still advances, so
                    ' column i always matches the i-th element.
                    If IsDBNull(portElement.getAttribute("direction")) = False Then
                        XMLMatrix(PortMatrix_enum.PortMatrixPortName, i) = CStr(portElement.getAttribute("portName"))
                        XMLMatrix(PortMatrix_enum.PortMatrixDir, i) = CStr(portElement.getAttribute("direction"))
                        XMLMatrix(PortMatrix_enum.PortMatrixType, i) = CStr(portElement.getAttribute("portType"))
                        XMLMatrix(PortMatrix_enum.PortMatrixFluidName, i) = CStr(portElement.getAttribute("nameOfFluid"))
                    End If
                    i = i + 1
                Next portElement
            End If
        Next child
    End Sub
    ''' <summary>
    ''' Disconnects each port of the XML configuration that names a connected fluid.
    ''' </summary>
    Private Sub disconnectPorts(ByRef EDF As String, ByRef ActX As ActiveXtension)
        Dim numPorts As Integer
        Dim XMLMatrix(,) As String
        XMLStringToMatrix(EDF, numPorts, XMLMatrix)
        For i As Integer = 0 To numPorts - 1
            If Len(XMLMatrix(PortMatrix_enum.PortMatrixFluidName, i)) > 0 Then
                ActX.Disconnect(XMLMatrix(PortMatrix_enum.PortMatrixDir, i), XMLMatrix(PortMatrix_enum.PortMatrixType, i), _
                                XMLMatrix(PortMatrix_enum.PortMatrixPortName, i), XMLMatrix(PortMatrix_enum.PortMatrixFluidName, i))
            End If
        Next
    End Sub
    Private Sub RDATA(ByRef EDFConfig As HYSYS.InternalTextVariable, ByRef ActX As ActiveXtension)
    '*********************************************************************************
    'RDATA is a function to find out, if and how many ports must be created new
    '*********************************************************************************
        Dim i As Integer
        Dim numOfports As Integer
        Dim XMLMatrix(,) As String
        Dim j As Integer
        'the DOM object is analysed and stored in a matrix
        XMLStringToMatrix((EDFConfig.Value), numOfports, XMLMatrix)
        Dim portCount As Integer
        'creation of ports
        For i = 0 To numOfports - 1
            'count how many ports exist already
            portCount = ActX.ports_count()
            Dim portExists As Boolean
            ' The comparison is exact and case-sensitive. An empty column holds Nothing, which
            ' equals "" in VB, so portExists becomes False. Any other value keeps the previous
            ' port's portExists, because a Dim without an initializer inside a loop is not reset
            ' on each pass.
            If XMLMatrix(PortMatrix_enum.PortMatrixDir, i) = "Inlet" Then
                portExists = True
            ElseIf XMLMatrix(PortMatrix_enum.PortMatrixDir, i) = "Outlet" Then
                portExists = True
            ElseIf XMLMatrix(PortMatrix_enum.PortMatrixDir, i) = "" Then
                portExists = False
            End If

            If portExists = True Then
                ' The loop bound is fixed on entry, so reassigning portCount inside the loop
                ' does not change the number of passes.
                For j = 1 To portCount
                    portCount = ActX.ports_count()
                Next
            End If

        Next i
        ' Runs once after all ports are processed, even when numOfports is 0.
        postChangeConnections(ActX)

    End Sub

    Private Sub RDATAOnto(ByRef EDFConfig As HYSYS.InternalTextVariable, ByRef ActX As ActiveXtension)
       '*********************************************************************************
    'RDATAOnto is a function to compare porst of an old with the new unit. all ports
    'are analysed. if the content has been changed, hysys will work on it. 
    '*********************************************************************************
        
  
    End Sub
  
   
    Private Sub postChangeConnections(ByRef ActX As ActiveXtension)
        ActX.UnitValidate("")
    End Sub
    Public Sub COGents_ForwardMonitoring(ByRef myparam As ICapeParameter, ByRef userVal As Object, _
            ByRef PMCName As String, ByRef varName As String, ByRef myListener As PMEinterfaces.ICapeListener)
        Dim errorDescription As String
        ' errorDescription starts as Nothing. Validate fills it through its ByRef argument before
        ' it is forwarded.
        myparam.Validate(errorDescription)
        ' The parentheses pass the parameter value as a copy, so the listener cannot change
        ' myparam.value.
        myListener.SetVariableChanged(PMCName, varName, (myparam.value), errorDescription)
    End Sub
End Module
End Namespace
