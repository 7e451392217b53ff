' Stand-in for the DevExpress UI suite's small parts that the station uses: DevExpress.Utils
' (DefaultBoolean, appearances), DevExpress.LookAndFeel and DevExpress.Skins (skin calls are only
' recorded) and DevExpress.XtraWaitForm.ProgressPanel (a busy spinner with a caption), on plain
' WinForms.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevExpress.Utils

    Public Enum DefaultBoolean
        [True]
        [False]
        [Default]
    End Enum

    ''' <summary>
    ''' Which of an appearance's values are applied. Every change raises the owner's Changed.
    ''' </summary>
    Public Class AppearanceOptions
        Private ReadOnly mOwner As AppearanceObject
        Private mUseFont, mUseBackColor, mUseForeColor As Boolean

        Friend Sub New(Owner As AppearanceObject)
            mOwner = Owner
        End Sub

        Public Property UseFont As Boolean
            Get
                Return mUseFont
            End Get
            Set(value As Boolean)
                mUseFont = value : mOwner.OnChanged()
            End Set
        End Property

        Public Property UseBackColor As Boolean
            Get
                Return mUseBackColor
            End Get
            Set(value As Boolean)
                mUseBackColor = value : mOwner.OnChanged()
            End Set
        End Property

        Public Property UseForeColor As Boolean
            Get
                Return mUseForeColor
            End Get
            Set(value As Boolean)
                mUseForeColor = value : mOwner.OnChanged()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Font and colours of a control or bar item; a value counts only while its Use option is on.
    ''' Changed fires on every change so the owner can show it at once.
    ''' </summary>
    Public Class AppearanceObject
        Private mFont As Font
        Private mBackColor As Color = Color.Empty
        Private mForeColor As Color = Color.Empty
        Public ReadOnly Property Options As AppearanceOptions
        Public Event Changed As EventHandler

        Public Sub New()
            Options = New AppearanceOptions(Me)
        End Sub

        Public Property Font As Font
            Get
                Return mFont
            End Get
            Set(value As Font)
                mFont = value : OnChanged()
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Return mBackColor
            End Get
            Set(value As Color)
                mBackColor = value : OnChanged()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return mForeColor
            End Get
            Set(value As Color)
                mForeColor = value : OnChanged()
            End Set
        End Property

        Friend Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The font in use, or Fallback when none is set or UseFont is off.</summary>
        Friend Function GetFont(Fallback As Font) As Font
            Return If(Options.UseFont AndAlso mFont IsNot Nothing, mFont, Fallback)
        End Function

        Friend Sub ApplyTo(c As Control)
            If Options.UseFont AndAlso mFont IsNot Nothing Then c.Font = mFont
            If Options.UseBackColor AndAlso Not mBackColor.IsEmpty Then c.BackColor = mBackColor
            If Options.UseForeColor AndAlso Not mForeColor.IsEmpty Then c.ForeColor = mForeColor
        End Sub

        ''' <summary>Sets the item's font and colours; unused values fall back to the strip's.</summary>
        Friend Sub ApplyTo(item As ToolStripItem)
            item.Font = GetFont(Nothing)
            item.BackColor = If(Options.UseBackColor, mBackColor, Color.Empty)
            item.ForeColor = If(Options.UseForeColor, mForeColor, Color.Empty)
        End Sub
    End Class

End Namespace

Namespace DevExpress.LookAndFeel

    ''' <summary>A look-and-feel setting; the skin name is only recorded.</summary>
    Public Class UserLookAndFeel
        Public Shared ReadOnly Property [Default] As New UserLookAndFeel
        Public Property SkinName As String = ""

        Public Sub SetSkinStyle(SkinName As String)
            Me.SkinName = SkinName
        End Sub
    End Class

    ''' <summary>A form component that holds the program's default look and feel.</summary>
    Public Class DefaultLookAndFeel
        Inherits Component

        Public Sub New(Container As IContainer)
            Container.Add(Me)
        End Sub

        Public ReadOnly Property LookAndFeel As UserLookAndFeel
            Get
                Return UserLookAndFeel.Default
            End Get
        End Property
    End Class

End Namespace

Namespace DevExpress.Skins

    Public NotInheritable Class SkinManager
        ''' <summary>True once EnableFormSkins was called; nothing else changes.</summary>
        Public Shared ReadOnly Property FormSkinsEnabled As Boolean

        Public Shared Sub EnableFormSkins()
            _FormSkinsEnabled = True
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraWaitForm

    ''' <summary>
    ''' A busy indicator: a turning arc with the caption beside it and, when ShowDescription is on,
    ''' the description under the caption, each in its own appearance's font.
    ''' </summary>
    Public Class ProgressPanel
        Inherits Control

        Private ReadOnly mTimer As New Timer With {.Interval = 100}
        Private mAngle As Integer
        Private Const mCaption As String = "Please Wait"
        Private Const mDescription As String = "Loading ..."
        Private mShowDescription As Boolean = True
        Public ReadOnly Property Appearance As New Utils.AppearanceObject
        Public ReadOnly Property AppearanceCaption As New Utils.AppearanceObject
        Public ReadOnly Property AppearanceDescription As New Utils.AppearanceObject

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            AddHandler Appearance.Changed, Sub()
                                               Appearance.ApplyTo(Me)
                                               Invalidate()
                                           End Sub
            AddHandler AppearanceCaption.Changed, Sub() Invalidate()
            AddHandler AppearanceDescription.Changed, Sub() Invalidate()
            AddHandler mTimer.Tick, Sub()
                                        mAngle = (mAngle + 30) Mod 360
                                        Invalidate()
                                    End Sub
        End Sub

        Public Property ShowDescription As Boolean
            Get
                Return mShowDescription
            End Get
            Set(value As Boolean)
                mShowDescription = value : Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            mTimer.Enabled = Visible
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            Dim capFont = AppearanceCaption.GetFont(Font)
            Dim descFont = AppearanceDescription.GetFont(Font)
            Dim capSize = TextRenderer.MeasureText(g, mCaption, capFont)
            Dim descSize = If(mShowDescription, TextRenderer.MeasureText(g, mDescription, descFont), Size.Empty)
            Dim spin = capFont.Height
            Dim w = spin + spin \ 2 + Math.Max(capSize.Width, descSize.Width)
            Dim h = Math.Max(spin, capSize.Height + descSize.Height)
            Dim x = Math.Max(0, (ClientSize.Width - w) \ 2)
            Dim y = Math.Max(0, (ClientSize.Height - h) \ 2)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Using p As New Pen(ForeColor, Math.Max(2, spin \ 8))
                g.DrawArc(p, x + 2, y + (h - spin) \ 2 + 2, spin - 4, spin - 4, mAngle, 270)
            End Using
            Dim tx = x + spin + spin \ 2
            Dim ty = y + (h - capSize.Height - descSize.Height) \ 2
            TextRenderer.DrawText(g, mCaption, capFont, New Point(tx, ty), ForeColor)
            If mShowDescription Then TextRenderer.DrawText(g, mDescription, descFont, New Point(tx, ty + capSize.Height), ForeColor)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then mTimer.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
