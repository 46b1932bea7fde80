' Builds an options dialog from a fixed list of page objects that all share the dialog's
' right-hand split panel, with one tree node per page labelled by the page's runtime type name.
' Selecting a node clears that panel and asks the page at the same index to add its controls. The
' page base class forwards Controls, ClientSize and layout calls to the shared panel.
Imports System.Windows.Forms

Public Class OptionDialog

    Protected m_pages As List(Of OptionPageBase)

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_pages = New List(Of OptionPageBase)()
        ' The list must exist before this call, because CreatePages adds to it.
        CreatePages()
    End Sub

    Protected Sub CreatePages()
        Dim panel As Panel = SplitContainer1.Panel2
        m_pages.Add(New OverallOptionPage(panel))
        m_pages.Add(New OptionPage2(panel))

        For Each page As OptionPageBase In m_pages
            ' Nodes are added in list order, so a node's index equals its page's index in m_pages.
            tvOptionPages.Nodes.Add(page.GetType().Name, page.GetType().Name)
        Next
    End Sub

    Public Sub ShowSubPage(ByVal subPage As OptionPageBase)
        SplitContainer1.Panel2.Controls.Clear()
        subPage.AddControls()
    End Sub

    Private Sub tvOptionPages_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvOptionPages.AfterSelect
        ' Only root nodes exist, so Node.Index maps directly into m_pages.
        ShowSubPage(m_pages(e.Node.Index))
    End Sub
End Class

Public Class OptionPageBase
    Protected m_panel As Panel
    Protected m_name As String

    Public Sub New(ByVal panel As Panel)
        m_panel = panel
    End Sub

    Public Overridable Sub AddControls()
        ' muss überschieben werden.
    End Sub

    Public Property Controls() As Object

        Get
            ' Returns the shared panel's collection, so a page's added controls land directly on
            ' the dialog panel.
            Controls = m_panel.Controls
        End Get

        Set(value As Object)
            ' nix tun hier
        End Set
    End Property

    Public Property Name() As Object
        Get
            Name = m_name
        End Get
        Set(value As Object)
            m_name = CType(value, String)
        End Set
    End Property

    Public Property ClientSize() As Size
        Get
            ClientSize = m_panel.ClientSize
        End Get
        Set(value As Size)
            m_panel.ClientSize = value
        End Set
    End Property

    Public Sub ResumeLayout(ByVal x As Boolean)
        m_panel.ResumeLayout(x)
    End Sub

    Public Sub SuspendLayout()
        m_panel.SuspendLayout()
    End Sub

    Public Sub PerformLayout()
        m_panel.PerformLayout()
    End Sub
End Class
