' Maps a button color style, a mouse state and a choice of half to a pair of colors. GetColor
' picks one of five style classes by the numeric value of ColorStyle, so every alias member draws
' as the style it equals. It then takes that style's FirstHalf or SecondHalf ButtonHalf and copies
' the two colors for the given MouseState into a new ButtonColor. Each style class builds its
' ButtonHalf values once, on the first read of its Default property, and every caller then shares
' that one instance. MouseState lists the states GetColor tests, plus alias names.
Namespace Controls
Public Class Constants

    Sub New()

    End Sub

    Public Class Colors

        Sub New()

        End Sub

        ''' <summary>
        ''' Only values 1 to 5 select a style in GetColor; 0 or any other number leaves it without
        ''' one.
        ''' </summary>
        Public Enum ColorStyle
            Blue = 1
            red = 2
            green = 3
            progressGray = 4
            progressDimGray = 5
            ' Other parts' names for these styles; each draws as the style it equals.
            SipRoyal = Blue
            LightGreen = green
            Orange = red
            pink = red
            BtnDefault = Blue
            Normal = Blue
            [Default] = Blue
            System = Blue
            Auto17 = Blue
            Generic = Blue
            grey = Blue
            GreyOrBlueSelected = Blue
            LighterBlue = Blue
            BlueReverse = Blue
            Blue_Colors = Blue
        End Enum

        Public Class Menu
            ''' <summary>
            ''' These fields are shared and writable, so a change here is seen by every reader.
            ''' MHOVER equals BlueStyle's SecondHalf.MHOVER1.
            ''' </summary>
            Public Shared MHOVER As Color = Color.FromArgb(190, 230, 253)
            Public Shared MDOWN As Color = Color.FromArgb(175, 222, 248)
        End Class

        ''' <summary>
        ''' Example: GetColor(ColorStyle.Orange, MouseState.hover, False) sees that Orange equals
        ''' red (2). It takes RedStyle.Default.SecondHalf and returns Color1 = (255, 163, 108) and
        ''' Color2 = (255, 136, 96). Each call returns a new ButtonColor, so the caller may change
        ''' it without touching the shared style.
        ''' </summary>
        Public Shared Function GetColor(ByVal clrStyle As ColorStyle, ByVal mState As MouseState, ByVal isFirstHalft As Boolean) As ButtonColor
            Dim mH As ButtonHalf
            ' Typed Object because the five style classes share no base type. FirstHalf and
            ' SecondHalf below are resolved by late binding at run time, which needs Option Strict
            ' Off. A clrStyle outside 1 to 5 leaves this Nothing, and that member access then
            ' throws.
            Dim curStyle As Object = Nothing
            Dim result As New ButtonColor()

            ' Compares numeric values, which is why aliases such as Orange or pink reach the
            ' matching branch.
            If clrStyle = ColorStyle.blue Then
                curStyle = BlueStyle.Default
            ElseIf clrStyle = ColorStyle.red Then
                curStyle = RedStyle.Default
            ElseIf clrStyle = ColorStyle.green Then
                curStyle = GreenStyle.Default
            ElseIf clrStyle = ColorStyle.progressGray Then
                curStyle = ProgressGrayStyle.Default
            ElseIf clrStyle = ColorStyle.progressDimGray Then
                curStyle = ProgressDimGrayStyle.Default
            End If

            If isFirstHalft Then
                mH = curStyle.FirstHalf
            Else
                mH = curStyle.SecondHalf
            End If

            ' MouseState.none, or any value with no branch, leaves both colors Transparent from
            ' ButtonColor's initializers.
            If mState = MouseState.down Then
                result.Color1 = mH.MDOWN1
                result.Color2 = mH.MDOWN2
            ElseIf mState = MouseState.hover Then
                result.Color1 = mH.MHOVER1
                result.Color2 = mH.MHOVER2
            ElseIf mState = MouseState.normal Then
                result.Color1 = mH.MNORM1
                result.Color2 = mH.MNORM2
            End If

            Return result

        End Function

        ''' <summary>
        ''' Holds two colors for each of the three states. Fields that a style does not set stay at
        ''' the Color default, Color.Empty.
        ''' </summary>
        Public Class ButtonHalf
            Public MNORM1 As Color
            Public MNORM2 As Color

            Public MHOVER1 As Color
            Public MHOVER2 As Color

            Public MDOWN1 As Color
            Public MDOWN2 As Color
        End Class

        Public Class ButtonColor
            ''' <summary>
            ''' Transparent is what GetColor returns for a state it does not handle.
            ''' </summary>
            Public Color1 As Color = Color.Transparent
            Public Color2 As Color = Color.Transparent
        End Class

        Public Class BlueStyle
            Private Shared m_style As BlueStyle
            Public FirstHalf As New ButtonHalf
            Public SecondHalf As New ButtonHalf

            ''' <summary>
            ''' The style is created on first read and the same instance is returned on every later
            ''' read, so changing a field of it changes the colors for all callers. RedStyle,
            ''' GreenStyle, ProgressGrayStyle and ProgressDimGrayStyle use the same pattern.
            ''' </summary>
            Public Shared ReadOnly Property [Default]() As BlueStyle
                Get
                    If m_style Is Nothing Then
                        m_style = New BlueStyle()
                    End If
                    Return m_style
                End Get
            End Property

            Sub New()

                ' FirstHalf normal colors are the same light grays in BlueStyle, RedStyle and
                ' GreenStyle; only hover and down differ per style.
                FirstHalf.MNORM1 = Color.FromArgb(242, 242, 242)
                FirstHalf.MNORM2 = Color.FromArgb(235, 235, 235)
                FirstHalf.MHOVER1 = Color.FromArgb(232, 246, 253)
                FirstHalf.MHOVER2 = Color.FromArgb(217, 240, 252)
                FirstHalf.MDOWN1 = Color.FromArgb(229, 244, 252)
                FirstHalf.MDOWN2 = Color.FromArgb(196, 229, 246)

                SecondHalf.MNORM1 = Color.FromArgb(221, 221, 221)
                SecondHalf.MNORM2 = Color.FromArgb(209, 209, 209)
                SecondHalf.MHOVER1 = Color.FromArgb(190, 230, 253)
                SecondHalf.MHOVER2 = Color.FromArgb(169, 219, 246)
                SecondHalf.MDOWN1 = Color.FromArgb(152, 213, 239)
                SecondHalf.MDOWN2 = Color.FromArgb(104, 179, 219)

            End Sub

        End Class

        Public Class RedStyle
            Private Shared m_style As RedStyle
            Public FirstHalf As New ButtonHalf
            Public SecondHalf As New ButtonHalf

            Public Shared ReadOnly Property [Default]() As RedStyle
                Get
                    If m_style Is Nothing Then
                        m_style = New RedStyle()
                    End If
                    Return m_style
                End Get
            End Property

            Sub New()

                FirstHalf.MNORM1 = Color.FromArgb(242, 242, 242)
                FirstHalf.MNORM2 = Color.FromArgb(235, 235, 235)
                FirstHalf.MHOVER1 = Color.FromArgb(255, 210, 217)
                FirstHalf.MHOVER2 = Color.FromArgb(255, 187, 198)
                FirstHalf.MDOWN1 = Color.FromArgb(255, 210, 207)
                FirstHalf.MDOWN2 = Color.FromArgb(255, 177, 178)

                SecondHalf.MNORM1 = Color.FromArgb(221, 221, 221)
                SecondHalf.MNORM2 = Color.FromArgb(209, 209, 209)
                SecondHalf.MHOVER1 = Color.FromArgb(255, 163, 108)
                SecondHalf.MHOVER2 = Color.FromArgb(255, 136, 96)
                SecondHalf.MDOWN1 = Color.FromArgb(255, 145, 88)
                SecondHalf.MDOWN2 = Color.FromArgb(255, 97, 71)

            End Sub

        End Class

        Public Class GreenStyle
            Private Shared m_style As GreenStyle
            Public FirstHalf As New ButtonHalf
            Public SecondHalf As New ButtonHalf

            Public Shared ReadOnly Property [Default]() As GreenStyle
                Get
                    If m_style Is Nothing Then
                        m_style = New GreenStyle()
                    End If
                    Return m_style
                End Get
            End Property

            Sub New()

                FirstHalf.MNORM1 = Color.FromArgb(242, 242, 242)
                FirstHalf.MNORM2 = Color.FromArgb(235, 235, 235)
                FirstHalf.MHOVER1 = Color.FromArgb(215, 255, 215)
                FirstHalf.MHOVER2 = Color.FromArgb(176, 245, 192)
                FirstHalf.MDOWN1 = Color.FromArgb(205, 255, 205)
                FirstHalf.MDOWN2 = Color.FromArgb(156, 238, 172)

                SecondHalf.MNORM1 = Color.FromArgb(221, 221, 221)
                SecondHalf.MNORM2 = Color.FromArgb(209, 209, 209)
                SecondHalf.MHOVER1 = Color.FromArgb(100, 241, 43)
                SecondHalf.MHOVER2 = Color.FromArgb(74, 232, 93)
                SecondHalf.MDOWN1 = Color.FromArgb(0, 211, 40)
                SecondHalf.MDOWN2 = Color.FromArgb(74, 232, 93)

            End Sub

        End Class

        Public Class ProgressGrayStyle
            Private Shared m_style As ProgressGrayStyle
            Public FirstHalf As New ButtonHalf
            Public SecondHalf As New ButtonHalf

            Public Shared ReadOnly Property [Default]() As ProgressGrayStyle
                Get
                    If m_style Is Nothing Then
                        m_style = New ProgressGrayStyle()
                    End If
                    Return m_style
                End Get
            End Property

            ''' <summary>
            ''' Sets only the down colors. GetColor with hover or Normal on this style therefore
            ''' returns Color.Empty for both colors, not Transparent.
            ''' </summary>
            Sub New()

                FirstHalf.MDOWN1 = Color.FromArgb(252, 252, 252)
                FirstHalf.MDOWN2 = Color.FromArgb(218, 218, 218)

                SecondHalf.MDOWN1 = Color.FromArgb(201, 201, 201)
                SecondHalf.MDOWN2 = Color.FromArgb(213, 213, 213)

            End Sub

        End Class

        Public Class ProgressDimGrayStyle
            Private Shared m_style As ProgressDimGrayStyle
            Public FirstHalf As New ButtonHalf
            Public SecondHalf As New ButtonHalf

            Public Shared ReadOnly Property [Default]() As ProgressDimGrayStyle
                Get
                    If m_style Is Nothing Then
                        m_style = New ProgressDimGrayStyle()
                    End If
                    Return m_style
                End Get
            End Property

            ''' <summary>
            ''' As in ProgressGrayStyle, only the down colors are set, each a darker gray than
            ''' there; other states give Color.Empty.
            ''' </summary>
            Sub New()

                FirstHalf.MDOWN1 = Color.FromArgb(222, 222, 222)
                FirstHalf.MDOWN2 = Color.FromArgb(188, 188, 188)

                SecondHalf.MDOWN1 = Color.FromArgb(171, 171, 171)
                SecondHalf.MDOWN2 = Color.FromArgb(183, 183, 183)

            End Sub

        End Class

    End Class

    ''' <summary>
    ''' Values are none = 0, Normal = 1, hover = 2, down = 3. GetColor tests hover, down and Normal,
    ''' so none yields Transparent colors.
    ''' </summary>
    Public Enum MouseState
        none
        Normal
        hover
        down
        ' Other parts' names for these states.
        MOUSE_NONE = none
        Out = Normal
        Up = Normal
        MouseState_Normal = Normal
        SipMSNormal = Normal
        MOUSE_ENTER = hover
        MOUSE_OVER = hover
    End Enum
End Class
End Namespace
