' Localised variant of an inherited button class that has a separate ButtonText as well as Text.
' LngId binds only Text to the string-table entry, yet both setters are locked once an ID is set.
' Neither constructor applies the standard font, so the inherited font stays.
Imports System.Windows.Forms
Namespace LocalisedControls

    Public Class SipSimpleButton
        Inherits IxsaLix.Controls.SipSimpleButton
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

        Public Sub New(ByVal s As String)
            MyBase.New(s)
            m_lngId = 0
        End Sub

        Public Sub New()
            MyBase.New()
            m_lngId = 0
        End Sub

        Public Overrides Property Text() As String
            Get

                Return MyBase.Text

            End Get

            Set(ByVal Value As String)
                ' An unbound button looks up designer text to find an ID, then keeps the text as
                ' typed.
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
                ' There is no design-time lookup here: ButtonText is stored as given while unbound
                ' and ignored afterwards.
                If (m_lngId = 0) Then
                    MyBase.ButtonText = Value
                End If
            End Set

        End Property

    End Class

End Namespace
