using System;
using System.Linq;
using System.Text;
using A = DocumentFormat.OpenXml.Drawing;
using DW = DocumentFormat.OpenXml.Drawing.Wordprocessing;
using C = DocumentFormat.OpenXml.Drawing.Charts;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using DocumentFormat.OpenXml.Office2010.Word;
using CDoc = DocumentFormat.OpenXml.CustomProperties;
using Bibliography = DocumentFormat.OpenXml.Office2010.CustomUI;
// using ImageStampControl;
using System.Drawing;
using System.Security;
// using SIP.ImageProcess;
// using SipPictureControl;
// using Zaltetro.ImageSelect;
// using IPicCtrl;


namespace WordExport.CreateWordDocument
{
  class Hyperlinks : FullDocument
    {
      public Hyperlink GetHyperlink(string txt, string uri, MainDocumentPart mdp)
      {
          //id generieren 
          AddHyperlinkId(uri, mdp);
          // The Id must match the relationship id that AddHyperlinkId has just registered with the
          // same m_linkId, so the counter may only be increased after both have used it.
          var hl = new Hyperlink() { History = true, Id = "hId" + m_linkId };
          //einmal aufgerufen -> id improvisieren
          //damit überschreitungen vermieden werden 
          m_linkId++;

          hl.Append(GetHypRun(txt));
          return hl;
      }
      Run GetHypRun(string txt)
      {
          // Insert a repeated run.
          var run = new Run();

          // Create a new run properties instance.
          RunProperties runProps = new RunProperties();

          // Create a new run style and set the style reference.
          RunStyle rStyle = new RunStyle() { Val = "Hyperlink" };

          // The explicit colour is used as a fallback when the theme does not resolve the
          // Hyperlink theme colour.
          var col = new DocumentFormat.OpenXml.Wordprocessing.Color() { Val = "0563C1", ThemeColor = ThemeColorValues.Hyperlink };
          // With a template the run keeps only the Hyperlink style and colour, and the font comes
          // from the template.
          if (Options.Word.TemplatePath == "")
          {
              RunFonts runFon = new RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };
              FontSize fontSize = new FontSize() { Val = "18" };
              runProps.Append(runFon);
              runProps.Append(fontSize);
          }

          // Add the run style to the run properties.
          runProps.PrependChild(rStyle);
          runProps.InsertBefore(col, runProps.GetFirstChild<FontSize>());

          // Create the text element and 
          // assign it to the run.
          var text = new Text() { Text = txt };

          // Add the run properties and text to 
          // the run.
          run.Append(runProps);
          run.Append(text);
          return run;
      }
      //HyperlinkRelationship
      //Relationship von einem Hyperlink ist eine referenz zu einem Dateipfad oder WebAdresse
      //IDs einmalig da, Relationship bestimmt wie referenz gefunden werden soll
      //id des relationship element muss in dem Document bekannt sein
      public void AddHyperlinkId(string uri, MainDocumentPart mdp)
      {
          // The relationship is marked external and the uri must be absolute; a relative or
          // malformed uri makes the Uri constructor throw before any id is used.
          mdp.AddHyperlinkRelationship(
              new Uri(uri, UriKind.Absolute), true, "hId" + m_linkId);
      }
    }
}
