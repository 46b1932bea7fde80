' Drop-down tool strip button localised through LngId. Setting the ID writes its entry to Text on
' every set and locks both Text and ButtonText while it is non-zero. The standard font is applied
' in the constructor.
Namespace LocalisedControls

    Public Class ToolStripDropDownButtonControl
        Inherits IxsaLix.Controls.ToolStripDropDownButtonControl
        Implements ILocalisable

#Region " Properties "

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

        Public Overrides Property Text() As String
            Get

                Return MyBase.Text

            End Get

            Set(ByVal Value As String)
                ' When unbound, designer text may bind an ID through FindText and is kept as
                ' typed; when bound, the assignment is ignored.
                If (m_lngId = 0) Then
                    If DesignMode Then
                        m_lngId = LocalisedControl.FindText(Value)
                    End If
                    MyBase.Text = Value

                End If
            End Set
        End Property

        Public Overrides Property ButtonText() As String
            Get
                Return MyBase.ButtonText

            End Get

            Set(ByVal Value As String)
                ' ButtonText has the same lock but no lookup, and binding does not update it.
                If (m_lngId = 0) Then
                    MyBase.ButtonText = Value
                End If
            End Set

        End Property

    End Class

End Namespace
