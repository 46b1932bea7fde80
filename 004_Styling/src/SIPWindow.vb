' A Window that loads its own resource dictionary and style when it is constructed. It lets
' callers show or hide the minimize and maximize buttons of its template. The chosen visibility is
' kept in a field and applied to the template buttons only once the window is loaded. It is
' applied both from the property setter and again from the Loaded handler, so a value set before
' the window is shown still takes effect.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup

Public Class SIPWindow
    Inherits Window
    Sub New()
        Dim uri As New Uri("/Styling;component/Windows/SIPWindow/SIPWindowStyle.xaml", UriKind.RelativeOrAbsolute)
        ' The loaded dictionary replaces Resources entirely, and the style lookup on the next line
        ' depends on it being in place.
        Me.Resources = CType(Application.LoadComponent(uri), ResourceDictionary)

        ' TryFindResource returns Nothing when the key is absent, which leaves the window without
        ' an explicit style.
        Me.Style = CType(Me.TryFindResource("SIPWindowStyle"), Style)

    End Sub

    ''' <summary>
    ''' Defaults to True, so the buttons stay visible unless a caller hides them.
    ''' </summary>
    Private m_ShowMinMax As Boolean = True

    ''' <summary>
    ''' Show min and max buttons on window
    ''' </summary>
    Public Property ShowMinMaxButton As Boolean
        Set(ByVal Value As Boolean)
            m_ShowMinMax = Value
            ShowMinMax(Value)
        End Set
        Get
            Return m_ShowMinMax
        End Get
    End Property

    Private m_MaxButton As System.Windows.Controls.Button
    Private m_MinButton As System.Windows.Controls.Button

    ''' <summary>
    ''' Button references are cached after the first successful lookup. A part that is not found
    ''' stays Nothing and is looked up again on the next call. Hidden keeps the buttons' layout
    ''' space, unlike Collapsed.
    ''' </summary>
    Private Sub ShowMinMax(ByVal val As Boolean)
        If Me.IsLoaded Then

            If m_MinButton Is Nothing Then
                m_MinButton = CType(Me.GetTemplateChild("MinButton"), Button)
            End If

            If m_MaxButton Is Nothing Then
                m_MaxButton = CType(Me.GetTemplateChild("MaxButton"), Button)
            End If

            If val Then
                If m_MaxButton IsNot Nothing Then
                    m_MaxButton.Visibility = Visibility.Visible
                End If
                If m_MinButton IsNot Nothing Then
                    m_MinButton.Visibility = Visibility.Visible
                End If
            Else
                If m_MaxButton IsNot Nothing Then
                    m_MaxButton.Visibility = Visibility.Hidden
                End If
                If m_MinButton IsNot Nothing Then
                    m_MinButton.Visibility = Visibility.Hidden
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies any value that was set while the template buttons could not yet be reached.
    ''' </summary>
    Private Sub SIPWindow_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ShowMinMax(m_ShowMinMax)
    End Sub
End Class
