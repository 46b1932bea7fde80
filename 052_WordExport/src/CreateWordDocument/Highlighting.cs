using System;
using System.Collections.Generic;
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
using System.Security;
using BELTETO.TextFormatting;
using BELTETO.TextHighlighting;   


namespace WordExport.CreateWordDocument
{
  class Highlighting
    {
       public Paragraph ParaHighlighting(string txt)
      {
          
      //Paragraph 
      Paragraph para = new Paragraph();
      ParagraphProperties paraPro = new ParagraphProperties();
      SpacingBetweenLines spacing = new SpacingBetweenLines()
          {
              After = "0",
              Line = "276", //anpassen für höheren zeilenabstand
              LineRule = LineSpacingRuleValues.Auto
          };  
      paraPro.Append(spacing);
      para.Append(paraPro);
     
          //formatieren hervorheben
          //formatierung und hervorhebung der einträge, der syntax kann vom
          //benutzer selbst zusammengestellt werden, HTML Tags wie in Html code
          SearchFormattedText sft = new SearchFormattedText
          {
              //der text muss ohne HTML Tags übergeben werden
              Text = txt,

              //wenn das Objekt noch leer ist oder ein neues soll erstellt werden
              //muss das Schema von Options.HListhighlightSchema angegeben werden
              HlSchema = Options.Word.TextHighlightingSchema
          };
          //die Suche wird automatisch gestartet
          sft.SearchIfNeeded();

          List<FormatSection> sections = new List<FormatSection>();
          // The sections are turned into a list so they can be sorted and have entries removed in
          // place; an empty list leads to the single-run branch further down.
          sections = sft.GetSections().ToList();

          if (sections.Count() > 0)
          {
              //die gefundenen Objekte werden nach dem Anfang sortiert
              sections.Sort(new SectionStartComparerAscending());

              //doppelte objekte enfernen
              DeleteDoubles(ref sections);


              //markierter code wird zeichenweise aufgerufen//
              int nextIdx = 1; //zum abgleich letztes element in der teilliste
              if (Options.Word.TemplatePath == "")
              {
                     // This run holds the text before the first section. When the first section
                     // starts at 0 it is an empty run that still carries the default font.
                     para.Append( //erstter teil
                          new Run(
                          (runProps()),
                          new  Text(txt.Substring(0, sections[0].Start)) { Space = SpaceProcessingModeValues.Preserve})
                          );
          }
          else
          {
              // When a template is set, the runs get no properties, so they take their font from
              // the template's styles.
              para.Append( //erstter teil
                      new Run(
                      new  Text(txt.Substring(0, sections[0].Start)) { Space = SpaceProcessingModeValues.Preserve})
                      );
          }

              // This loop assumes sorted sections that do not overlap. If a section ends after the
              // next one starts, the length of the gap becomes negative and Substring throws.
              foreach (BELTETO.TextFormatting.FormatSection sec in sections)
              {
                  para.Append(
                      //textstil, formatierung des textes //neuen formatstag verwenden
                      new Run(
                          (PropsConverter(sec)),
                          new Text(txt.Substring(sec.Start, sec.Lenght)))
                      );


                  // nextIdx is one ahead of sec, so sections[nextIdx] is the next section.
                  // Example: with 3 sections, gaps are written after the first and second, and the
                  // tail after the third.
                  if (nextIdx < sections.Count()) //wird für jedes element bis zum vorletzten einmal aufgerufen
                  {
                      //kommandos zum formatieren zwischen den stilen//
                      if (Options.Word.TemplatePath == "")
                      {
                          // This run is the unformatted gap between sec.End and the start of the
                          // next section. Preserve keeps leading and trailing spaces, which Word
                          // would otherwise drop.
                          para.Append(
                              new Run(
                              (runProps()),
                              new Text(txt.Substring(sec.End, sections[nextIdx].Start - sec.End)) { Space = SpaceProcessingModeValues.Preserve }) //funktioniert!
                              );

                      }
                      else
                      {
                          para.Append(
                              new Run(
                              new Text(txt.Substring(sec.End, sections[nextIdx].Start - sec.End)) { Space = SpaceProcessingModeValues.Preserve }) //funktioniert!
                              );

                      }
                      nextIdx++; //wenn kommando durchlaufen und Text formatiert wurde
                  }
                  else //wird für das letzte element aufgerufen
                  {
                      if (Options.Word.TemplatePath == "")
                      {
                          // This run is the tail from the last section's end to the end of the
                          // text. With a text of 20 characters and End 15, it is Substring(15, 5).
                          para.Append( //letzter teil
                              new Run(
                                  (runProps()),
                                  new Text(txt.Substring(sec.End, (txt.Length - sec.End))) { Space = SpaceProcessingModeValues.Preserve }) //damit der enter dazwischen gesetzt wird!
                              );
                      }
                      else
                      {
                          para.Append( //letzter teil
                              new Run(
                              new Text(txt.Substring(sec.End, (txt.Length - sec.End))) { Space = SpaceProcessingModeValues.Preserve }) //damit der enter dazwischen gesetzt wird!
                              );
                      }

                  }
              }
          }
          else
          {
              // No match was found, so the whole text becomes one run. Unlike the other runs, this
              // Text does not set Preserve.
              if (Options.Word.TemplatePath == "")//wird aufgerufen,
              {                                   //wenn keine übereinstimmung gefunden wurde
                  para.Append(
                      new Run(
                          (runProps()),
                          new Text(txt))
                      );

              }
              else
              {
                  para.Append(
                      new Run(
                      new Text(txt))
                      );
              }
          }

      return para;
     }
      //doppelte Abschnitte entfernen
      void DeleteDoubles(ref List<BELTETO.TextFormatting.FormatSection> sections)
      {
          // Because the list is sorted, sections with the same Start are next to each other.
          // Removing index i moves the next entry into i, so i is stepped back to compare that
          // entry again and only the last section with a given start stays.
          for (int i = 0; i < sections.Count(); i++)
          {
              //Wenn mehrere Abschnitte am gleichen Startpunkt anfangen, dann den ersten davon entfernen
              if(i<sections.Count()-1 && i<sections.Count() && sections[i].Start==sections[i+1].Start)
              {
                  sections.RemoveAt(i);
                  i--;
              }
          }
      }
      //Default Stil Verdana 9
      RunProperties runProps()
      {
          RunProperties runPro = new RunProperties();
          RunFonts runFon = new RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };
          // FontSize is given in half-points, so 18 means 9 pt.
          FontSize fontSize = new FontSize() { Val = "18" };
          runPro.Append(runFon);
          runPro.Append(fontSize);
          return runPro;
      }
      //Translate SIP FormatSection to OpenXml RunProperties
      RunProperties PropsConverter(FormatSection section)
      {
          RunProperties runPro = new  RunProperties();

          // Each run carries the full set of properties. Without a template, it needs the same
          // default font as the plain runs, otherwise the highlighted text would use Word's
          // default font.
          if (Options.Word.TemplatePath == "")
          {
              RunFonts runFon = new RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" };
              FontSize fontSize = new FontSize() { Val = "18" };
              runPro.Append(runFon);
              runPro.Append(fontSize);
          }

          FormatStyle style = section.Style;

          if (style.Bold)
          {
              Bold bold = new Bold();
              runPro.Append(bold);
          }

          if (style.Italic)
          {
              Italic italic = new Italic();
              runPro.Append(italic);
          }

          if (style.Underlined)
          {
              Underline underline = new Underline();
              runPro.Append(underline);
          }

          if (style.StrikeOut)
          {
              Strike strike = new Strike();
              runPro.Append(strike);
          }

          //The color values must be given in hex
          Color foreColor = new Color() { Val = style.ForeColor.ToInt32().ToString("X6") };
          // A Clear pattern with Fill paints the background colour of the run; Color "auto" only
          // affects the pattern, which is unused.
          Shading backColor = new Shading() {Val=ShadingPatternValues.Clear, Color="auto", Fill=style.BackColor.ToInt32().ToString("X6") };
          
          runPro.Append(foreColor);
          runPro.Append(backColor);

          return runPro;
      }


    }

 
   
   
        //wird verwendet um sections in der richtigen reihenfolge au
        //textausschnitte zu geben, siehe sort latter in ParaHighlighting() 
        //benutzt IComparer und damit wird mit sort methode aufgerufen
        public class SectionStartComparerAscending : System.Collections.Generic.IComparer<FormatSection>
        {
            public int Compare(FormatSection x, FormatSection y)
            {
                // Only Start decides the order, so sections with equal starts count as equal.
                // List.Sort is not stable, so their order among each other is not kept.
                if (x.Start.CompareTo(y.Start) != 0)
                {
                    return x.Start.CompareTo(y.Start);
                }
                return 0;
            }
        }     
}
