Imports CAPEOPEN

Namespace CapeError
''' <summary>
''' Keeps the last CAPE-OPEN error of the object that owns it and reports it through the error
''' interfaces, which that owner forwards.
''' </summary>
Public NotInheritable Class CapeErrorCO
  Implements ECapeRoot, ECapeUser, ECapeBadInvOrder, ECapePersistenceNotFound

  ''' <summary>
  ''' Interface named by the error when setCOError is given none.
  ''' </summary>
  Public m_defaultInterface As String
  Private m_operation As String
  Private m_description As String
  Private m_kind As eCapeErrorInterfaceHR_tag
  Private m_code As Integer
  Private m_interfaceName As String

  Public Sub setCOError(ByVal operation As String, ByVal description As String, ByVal errIface As eCapeErrorInterfaceHR_tag, ByVal code As Integer, ByVal interfaceName As String)
    m_operation = operation
    m_description = description
    m_kind = errIface
    m_code = code
    m_interfaceName = interfaceName
  End Sub

  ''' <summary>
  ''' The error kind's name without its HR suffix, e.g. ECapeUnknown.
  ''' </summary>
  Public ReadOnly Property name() As String Implements ECapeRoot.name
    Get
      Dim kind As String = [Enum].GetName(GetType(eCapeErrorInterfaceHR_tag), m_kind)
      If kind Is Nothing Then Return "ECapeUnknown"
      Return Left(kind, Len(kind) - 2)
    End Get
  End Property

  Public ReadOnly Property code() As Integer Implements ECapeUser.code
    Get
      Return m_code
    End Get
  End Property

  Public ReadOnly Property description() As String Implements ECapeUser.description
    Get
      Return m_description
    End Get
  End Property

  Public ReadOnly Property scope() As String Implements ECapeUser.scope
    Get
      Return m_interfaceName
    End Get
  End Property

  Public ReadOnly Property interfaceName() As String Implements ECapeUser.interfaceName
    Get
      If Len(m_interfaceName) = 0 Then Return m_defaultInterface
      Return m_interfaceName
    End Get
  End Property

  Public ReadOnly Property operation() As String Implements ECapeUser.operation
    Get
      Return m_operation
    End Get
  End Property

  Public ReadOnly Property moreInfo() As String Implements ECapeUser.moreInfo
    Get
      Return ""
    End Get
  End Property

  Public ReadOnly Property requestedOperation() As String Implements ECapeBadInvOrder.requestedOperation
    Get
      Return m_operation
    End Get
  End Property

  Public ReadOnly Property itemName() As String Implements ECapePersistenceNotFound.itemName
    Get
      Return ""
    End Get
  End Property
End Class
End Namespace
