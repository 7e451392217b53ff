' Stand-in for the DevExpress XtraEditors library: XtraForm (a plain Form with an appearance and
' icon options), LabelControl (a Label drawn in its appearance's font and colours) and the
' BorderStyles enum of the bar items.
Imports System.Drawing
Imports System.Windows.Forms
Imports DevExpress.Utils

Namespace DevExpress.XtraEditors

    Public Class XtraForm
        Inherits Form

        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property IconOptions As FormIconOptions

        Public Sub New()
            IconOptions = New FormIconOptions(Me)
            AddHandler Appearance.Changed, Sub() Appearance.ApplyTo(Me)
        End Sub

        ''' <summary>
        ''' A maximized form covers the screen itself, as no window manager may be there to do it.
        ''' </summary>
        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            If WindowState = FormWindowState.Maximized Then Bounds = Screen.FromControl(Me).Bounds
        End Sub
    End Class

    ''' <summary>The form's icon; setting it sets the window icon.</summary>
    Public Class FormIconOptions
        Private ReadOnly mForm As Form

        Friend Sub New(Form As Form)
            mForm = Form
        End Sub

        Public Property Icon As Icon
            Get
                Return mForm.Icon
            End Get
            Set(value As Icon)
                If value IsNot Nothing Then mForm.Icon = value
            End Set
        End Property
    End Class

    ''' <summary>A label that sizes itself to its text, drawn in its appearance's font and colours.</summary>
    Public Class LabelControl
        Inherits Label

        Public ReadOnly Property Appearance As New AppearanceObject

        Public Sub New()
            AutoSize = True
            AddHandler Appearance.Changed, Sub() Appearance.ApplyTo(Me)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Enum BorderStyles
        [Default]
        NoBorder
    End Enum

End Namespace
