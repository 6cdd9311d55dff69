' Gives one shared toolbox object through the My namespace and defines a COM-visible proxy that
' creates the FSA form for a COM host. Initialize replaces the default form with one built from
' the host's values.
Namespace My
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyInteropToolbox
        Private _toolbox As New Microsoft.InteropFormTools.InteropToolbox
        ''' <summary>
        ''' Returns the MyInteropToolbox managed object.
        ''' </summary>
        Public ReadOnly Property InteropToolbox() As Microsoft.InteropFormTools.InteropToolbox
            Get
                Return _toolbox
            End Get
        End Property
    End Module
End Namespace


Namespace Interop
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual), _
     System.Runtime.InteropServices.ComVisible(True), _
     System.Runtime.InteropServices.ComSourceInterfaces(GetType(IHelloWorldFormEventSink))> _
    Public Class PartsOrdering
        Inherits Microsoft.InteropFormTools.InteropFormProxyBase
        ''' <summary>
        ''' The default form has no VIN, paths or connection data, so its button only shows the VIN
        ''' prompt until Initialize runs.
        ''' </summary>
        Public Sub New()
            'Creates a default instance to place in FormInstance.
            FormInstance = New FSA
            'Registers the instance for events.
            RegisterFormInstance()
        End Sub

        Public Overridable Sub Initialize(ByVal VIN As String, ByVal Server As String, ByVal User As String, ByVal Parola As String)
            ' Unregistering before the swap and registering after it keeps the registration
            ' matched to the form now held in FormInstance.
            UnregisterFormInstance()
            ' The Java runtime, JAR and service address are fixed here; the COM host supplies the
            ' VIN, server and credentials.
            FormInstance = New FSA("C:\FSA\jre1.5.0_14\bin\java.exe", "C:\FSA\etis-fsaws-client.jar", _
                              "http://www.etis.ford.com/services/fsa/1.0", VIN, Server, User, Parola)
            RegisterFormInstance()

        End Sub

    End Class
End Namespace
