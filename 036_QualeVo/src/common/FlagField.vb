Namespace common
    '*Zweck
    'die Verwaltung und Pruefroutinen von Wertesammlungen in Long-Variablen.
    Class FlagField

        ''' <summary>
        ''' A 32-bit Integer; each flag is a bit mask over it.
        ''' </summary>
        Private m_lFlagField As Integer

        Public Sub New()
            m_lFlagField = 0
        End Sub

        'Zweck:
        '   Rücksetzen des Flagfields
        Public Sub reset()
            m_lFlagField = 0
        End Sub

        'Zweck:
        '   Prüfen, ob das Flag gesetzt ist des Flagfields
        '*Beschreibung der Funktion
        '   Bei Flags handelt es sich um Bits in einer Long-Zahl.
        '   ihre Reihenfolge wird durch FLAG_xxxx vorgegeben
        Public Overloads Overridable Function isSet(ByVal lFlag As Integer) As Boolean
            ' All bits of lFlag must be set. Example: a field of 5 (0101) with 3 (0011) gives
            ' False. isSet(0) is always True.
            Return (m_lFlagField And lFlag) = lFlag
        End Function

        Public Overloads Overridable Function isNotSet(ByVal lFlag As Integer) As Boolean
            Return Not isSet(lFlag)
        End Function

        Public Overloads Overridable Function isPartlySet(ByVal lFlags As Integer) As Boolean
            ' True when any bit of lFlags is set; isPartlySet(0) is False.
            Return (m_lFlagField And lFlags) > 0
        End Function


        '*Zweck:
        '  Die gesetzten Flags ausgeben. Ausgabe ist bitwert mit lFlags verundet
        '*Beschreibung der Funktion
        '   Bei Flags handelt es sich um Bits in einer Long-Zahl.
        '   ihre Reihenfolge wird durch FLAG_xxxx vorgegeben
        Public Overloads Overridable Function getSet(ByVal lFlags As Integer) As Integer
            ' Example: a field of 5 with 6 gives 4.
            Return m_lFlagField And lFlags
        End Function

        'Zweck:
        '   Das Flag des Flagfields setzen.
        '*Beschreibung der Funktion
        '   Bei Flags handelt es sich um Bits in einer Long-Zahl.
        '   ihre Reihenfolge wird durch FLAG_xxxx vorgegeben
        Public Overloads Overridable Sub setFlag(ByVal lFlag As Integer)
            m_lFlagField = m_lFlagField Or lFlag
        End Sub

        'Zweck:
        '   Das gewünschte Flag entkräftigen.
        '*Beschreibung der Funktion
        '   Bei Flags handelt es sich um Bits in einer Long-Zahl.
        '   ihre Reihenfolge wird durch FLAG_xxxx vorgegeben
        Public Overloads Overridable Sub unsetFlag(ByVal lFlag As Integer)
            ' Example: a field of 7 (0111) unset with 2 gives 5 (0101).
            m_lFlagField = m_lFlagField And (Not lFlag)
        End Sub
    End Class
End Namespace
