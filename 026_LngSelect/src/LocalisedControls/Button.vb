' Button whose caption can be bound to a string-table ID. Setting LngId stores the ID and shows
' that entry, after which the Text setter ignores later assignments.
Imports System.Windows.Forms
Namespace LocalisedControls

    Public Class Button
        Inherits System.Windows.Forms.Button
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
                ' In the designer an unbound caption is looked up by its text, so a matching entry
                ' binds LngId; setting LngId to 0 empties the caption and unlocks Text.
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
