' Stand-in for the DevExpress XtraTab library: a page container that shows only its selected page
' (the station hides the tab headers and switches pages in code, so no header is drawn).
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Forms
Imports DevExpress.Utils

Namespace DevExpress.XtraTab

    ''' <summary>One page: a panel filling its tab control.</summary>
    Public Class XtraTabPage
        Inherits Panel
    End Class

    Public Class XtraTabPageCollection
        Inherits Collection(Of XtraTabPage)
        Private ReadOnly mOwner As XtraTabControl

        Friend Sub New(Owner As XtraTabControl)
            mOwner = Owner
        End Sub

        Public Sub AddRange(Pages As XtraTabPage())
            For Each p In Pages
                Add(p)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As XtraTabPage)
            MyBase.InsertItem(index, item)
            item.Dock = DockStyle.Fill
            mOwner.Controls.Add(item)
            mOwner.UpdatePages()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the pages; only SelectedTabPage is visible (the first page while none is selected).
    ''' </summary>
    Public Class XtraTabControl
        Inherits Control
        Implements ISupportInitialize

        Private mSelected As XtraTabPage
        Public ReadOnly Property TabPages As XtraTabPageCollection
        ''' <summary>Recorded only: no header is drawn either way.</summary>
        Public Property ShowTabHeader As DefaultBoolean = DefaultBoolean.Default

        Public Sub New()
            TabPages = New XtraTabPageCollection(Me)
        End Sub

        Public Property SelectedTabPage As XtraTabPage
            Get
                Return mSelected
            End Get
            Set(value As XtraTabPage)
                mSelected = value
                UpdatePages()
            End Set
        End Property

        Friend Sub UpdatePages()
            If mSelected Is Nothing AndAlso TabPages.Count > 0 Then mSelected = TabPages(0)
            For Each p In TabPages
                p.Visible = (p Is mSelected)
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            UpdatePages()
        End Sub
    End Class

End Namespace
