' Localised tool strip button built on an inherited control class that exposes ButtonText besides
' Text. It is passed to SetStandards as a Control, so it gets the standard font. Binding LngId
' sets Text only, while both Text and ButtonText stop accepting values once an ID is set.
Namespace LocalisedControls

    Public Class ToolStripButtonControl
        Inherits IxsaLix.Controls.ToolStripButtonControl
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
                ' At design time the typed caption is reverse-looked up to bind an ID, and is then
                ' stored as given.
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
                ' ButtonText skips that lookup, so it never binds an ID itself.
                If (m_lngId = 0) Then
                    MyBase.ButtonText = Value
                End If
            End Set

        End Property

    End Class

End Namespace
