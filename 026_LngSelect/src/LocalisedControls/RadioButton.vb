' Radio button localised through LngId, which replaces the caption with the entry for that ID; an
' ID missing from the table gives an empty caption.
Namespace LocalisedControls

    Public Class RadioButton
        Inherits System.Windows.Forms.RadioButton
        Implements ILocalisable

#Region " Properties "

        Protected m_lngId As Long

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
                ' The designer's first caption may bind the button by exact-text lookup that
                ' ignores case; after binding, Text writes have no effect until LngId returns to
                ' 0.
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
