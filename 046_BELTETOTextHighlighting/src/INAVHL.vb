Imports System.Xml

''' <summary>
''' A highlighting schema file (*.INAVHL): XML with the schema's groups, their styles and their
''' synonyms.
''' </summary>
Public Class INAVHL
    Protected m_fileName As String

    Public Sub New(ByVal fileName As String)
        m_fileName = fileName
    End Sub

    ''' <summary>
    ''' Writes the schema as an INAVHL root element named after it, with one group element per
    ''' synonym group in the order GetAllSynonymGroups returns them, each holding one synonym
    ''' element per synonym.
    ''' </summary>
    Public Sub Export(ByVal schema As Schema)
        Dim doc As New XmlDocument()
        Dim root As XmlElement = doc.CreateElement("INAVHL")
        root.SetAttribute("name", schema.Name)
        doc.AppendChild(root)
        For Each grp As SynonymGroup In schema.GetAllSynonymGroups()
            Dim g As XmlElement = doc.CreateElement("group")
            g.SetAttribute("name", grp.Name)
            ' Boolean.ToString writes True or False, and numbers go out in the current culture's
            ' format.
            g.SetAttribute("visible", grp.Visible.ToString())
            g.SetAttribute("bold", grp.Style.Bold.ToString())
            g.SetAttribute("italic", grp.Style.Italic.ToString())
            g.SetAttribute("underlined", grp.Style.Underlined.ToString())
            g.SetAttribute("strikeOut", grp.Style.StrikeOut.ToString())
            g.SetAttribute("height", grp.Style.Height.ToString())
            ' Colours go out as #RRGGBB codes from FormatColor.ColorCode, so pure red (255, 0, 0)
            ' becomes #FF0000.
            g.SetAttribute("foreColor", grp.Style.ForeColor.ColorCode)
            g.SetAttribute("backColor", grp.Style.BackColor.ColorCode)
            For Each syn As Synonym In grp.GetSynonyms()
                Dim s As XmlElement = doc.CreateElement("synonym")
                s.SetAttribute("expression", syn.Expression)
                s.SetAttribute("regex", syn.IsRegex.ToString())
                s.SetAttribute("priority", syn.Priority.ToString())
                s.SetAttribute("visible", syn.Visible.ToString())
                g.AppendChild(s)
            Next
            root.AppendChild(g)
        Next
        ' Save creates or overwrites the file; nothing here catches a failing write, so its
        ' exception reaches the caller.
        doc.Save(m_fileName)
    End Sub
End Class
