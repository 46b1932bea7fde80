' Menu item localised through LngId. Because it derives from the standard ToolStripMenuItem,
' FormLanguage's SetMenuLng still descends into its drop-down items. Its constructors apply no
' standard font and pass text and image to the base as given.
Imports System.Windows.Forms
Namespace LocalisedControls

    Public Class ToolStripMenuItem
        Inherits System.Windows.Forms.ToolStripMenuItem
        Implements ILocalisable

#Region " Properties "

        Protected m_lngid As Long

        Public Property LngId() As Long Implements ILocalisable.LngId
            Get
                Return m_lngId
            End Get
            Set(ByVal Value As Long)
                ' Setting an ID replaces the item text with that entry, and setting 0 empties it.
                m_lngId = Value
                MyBase.Text = LocalisationDb.GetLng(m_lngId)

            End Set
        End Property

#End Region

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal s As String)
            MyBase.new(s)
        End Sub

        Public Sub New(ByVal s As String, ByVal i As Image)
            MyBase.New(s, i)
        End Sub

        Public Overrides Property Text() As String
            Get

                Return MyBase.Text

            End Get

            Set(ByVal Value As String)
                ' Unbound items look up designer text, and bound items drop Text assignments.
                If (m_lngId = 0) Then
                    If DesignMode Then
                        m_lngId = LocalisedControl.FindText(Value)
                    End If
                    MyBase.Text = Value

                End If
            End Set
        End Property

    End Class

End Namespace
