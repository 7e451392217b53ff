' Stand-in for UIAutomationClient's System.Windows.Automation, which Mono does not have: an
' automation element for a window handle.
Namespace System.Windows.Automation

    Public NotInheritable Class AutomationElement
        Public ReadOnly Property NativeWindowHandle As IntPtr

        Private Sub New(Handle As IntPtr)
            NativeWindowHandle = Handle
        End Sub

        Public Shared Function FromHandle(hwnd As IntPtr) As AutomationElement
            If hwnd = IntPtr.Zero Then Throw New ArgumentException("The window handle is zero.", NameOf(hwnd))
            Return New AutomationElement(hwnd)
        End Function
    End Class

End Namespace
