' Declares a COM event interface through which clients receive SampleEvent with a text argument.
Namespace Interop
    <System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch), _
    System.Runtime.InteropServices.ComVisible(True)> _
    Public Interface IHelloWorldFormEventSink
        Sub SampleEvent(ByVal sampleEventText As String)
    End Interface
End Namespace
