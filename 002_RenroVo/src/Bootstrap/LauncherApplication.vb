' Starts the Windows Forms application through the Visual Basic application model. Main creates
' the one LauncherApplication, stores it in a shared field and passes the arguments to Run, which
' then calls OnInitialize, OnStartup and OnCreateMainForm in turn. OnCreateMainForm applies the
' DevExpress skin and then builds frmMain. The shared helpers read the stored instance, so they
' rely on Main having run first.
Imports Microsoft.VisualBasic.ApplicationServices

Namespace Bootstrap

Friend Class LauncherApplication

    Inherits Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase

    ''' <summary>
    ''' Set once in Main and read by Instance and CloseSplash; before Main it is Nothing, and
    ''' CloseSplash's error then lands in its own Catch.
    ''' </summary>
    Private Shared theApp As LauncherApplication

    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining Or Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Public Shared Sub Main(ByVal args As String())
        theApp = New LauncherApplication()
        theApp.Run(args)
    End Sub

    Public Shared ReadOnly Property Instance As LauncherApplication
        Get
            Return theApp
        End Get
    End Property

    ''' <summary>
    ''' A second launch raises next-instance handling in the running copy instead of opening another
    ''' window, settings are saved on exit, and the process ends when frmMain closes even if other
    ''' forms remain.
    ''' </summary>
    Public Sub New()
        MyBase.New(AuthenticationMode.Windows)
        Me.EnableVisualStyles = True
        Me.IsSingleInstance = True
        Me.SaveMySettingsOnExit = True
        Me.ShutdownStyle = ShutdownMode.AfterMainFormCloses
    End Sub

    ''' <summary>
    ''' Can be called from any thread: if the splash form belongs to another thread, the method
    ''' re-invokes itself there, and that second call takes the Close branch.
    ''' </summary>
    Public Shared Sub CloseSplash()
        Try
            If theApp.MainForm Is Nothing OrElse Not theApp.MainForm.IsHandleCreated Then
                Windows.Forms.MessageBox.Show("Miguel, don't complain about this, you should have let me finish the application,  I hope you never get to read this...")
            End If
            If theApp.SplashScreen IsNot Nothing Then
                If theApp.SplashScreen.InvokeRequired Then
                    theApp.SplashScreen.Invoke(New MethodInvoker(AddressOf CloseSplash))
                Else
                    theApp.SplashScreen.Close()
                End If
            End If
        Catch ex As Exception
            ' Failures are reported in a message box and not rethrown, so callers never see an
            ' exception from this method.
            Windows.Forms.MessageBox.Show("Error while closing splash screen: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Pointers are 8 bytes in a 64-bit process and 4 in a 32-bit one.
    ''' </summary>
    Public Shared Function Is64BitProcess() As Boolean
        Return IntPtr.Size = 8
    End Function

    ''' <summary>
    ''' Turning off auto scaling keeps control sizes as designed while the form loses its border and
    ''' buttons and fills the screen.
    ''' </summary>
    Public Shared Sub MakeFullScreen(ByVal goBackForm As Form)
        With goBackForm
            .AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
            .FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
            .ControlBox = False
            .MaximizeBox = False
            .MinimizeBox = False
            .StartPosition = FormStartPosition.CenterScreen
            .WindowState = System.Windows.Forms.FormWindowState.Maximized
        End With
    End Sub

    Protected Overrides Sub OnCreateMainForm()
        Try
            ' The skin is enabled and chosen before frmMain is constructed, so the form is built
            ' under it.
            DevExpress.Skins.SkinManager.EnableFormSkins()
            DevExpress.LookAndFeel.UserLookAndFeel.Default.SetSkinStyle("Office 2010 Black")
            Windows.Forms.Application.EnableVisualStyles()
            Me.MainForm = New RenroVo.Sydarel.OrderCheck.frmMain
        Catch ex As Exception
            Windows.Forms.MessageBox.Show("Error while creating main app form: " & ex.Message & If(ex.InnerException IsNot Nothing, ex.InnerException.Message, ""))
            ' Rethrowing stops startup instead of letting the application run with no main form.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This override creates no splash screen.
    ''' </summary>
    Protected Overrides Sub OnCreateSplashScreen()
    End Sub

    Protected Overrides Function OnInitialize(ByVal commandLineArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As Boolean
        System.Threading.Thread.CurrentThread.Name = "Main Thread"
        Dim myProcess As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess
        ' Affinity is a bit mask: 1 sets only bit 0, so every thread of the process runs on the
        ' first logical processor.
        myProcess.ProcessorAffinity = New IntPtr(1)
        Return MyBase.OnInitialize(commandLineArgs)
    End Function

    Protected Overrides Function OnStartup(ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) As Boolean
        Return MyBase.OnStartup(e)
    End Function

    ''' <summary>
    ''' After showing the message it defers to the base class, whose result tells the application
    ''' model whether the exception counts as handled.
    ''' </summary>
    Protected Overrides Function OnUnhandledException(ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) As Boolean
        Windows.Forms.MessageBox.Show("Well, this is going to be fun, have another go at me, I just cannot see how this could be wrongGood luck with Lebron:" & e.Exception.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return MyBase.OnUnhandledException(e)
    End Function

End Class

End Namespace
