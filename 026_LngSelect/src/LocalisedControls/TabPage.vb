' Tab page whose header text is bound through LngId, with the standard font set by both
' constructors; a bound page ignores later Text assignments.
Imports System.Windows.Forms
Namespace LocalisedControls

    Public Class TabPage
        Inherits System.Windows.Forms.TabPage
        Implements ILocalisable

#Region " Properties "

        ''' <summary>
        ''' VB identifiers ignore case, so m_lngId in the members below refers to this same field.
        ''' </summary>
        Protected m_lngid As Long

        Public Property LngId() As Long Implements ILocalisable.LngId
            Get
                Return m_lngId
            End Get
            Set(ByVal Value As Long)
                m_lngId = Value
                MyBase.Text = LocalisationDb.GetLng(m_lngId)

            End Set
        End Property

#End Region

        Public Sub New()
            MyBase.New()
            LocalisedControl.SetStandards(Me)
            m_lngId = 0
        End Sub

        Public Sub New(ByVal s As String)
            MyBase.new(s)
            LocalisedControl.SetStandards(Me)
            m_lngId = 0
        End Sub

        Public Overrides Property Text() As String
            Get

                Return MyBase.Text

            End Get

            Set(ByVal Value As String)
                ' An unbound page looks up designer text to find an ID, then keeps the text as
                ' typed.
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
