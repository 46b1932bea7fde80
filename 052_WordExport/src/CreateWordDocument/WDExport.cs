/*
 * Writes a Word document to the given path from downloaded data and then opens it with the program
 * associated with the file. Without a template path, FullDocument builds the body into a new
 * package that already has generated styles. With a template path, an empty document is saved
 * first and Template.CreateTemplate then fills the same file. IO errors show a localised dialog;
 * other errors are reported and written to the console.
 */
using System;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using DocumentFormat.OpenXml;


namespace WordExport.CreateWordDocument
{
    public class WDExport
    {
        public void CreateWordDocument(string filepath, DataDownload dsRead)
        {
            try
            {
                using (WordprocessingDocument doc = WordprocessingDocument.Create(filepath, WordprocessingDocumentType.Document))
                {
                FullDocument fullDoc = new FullDocument();
                GenerateStyle generateStyle = new GenerateStyle();

                DocumentFormat.OpenXml.Wordprocessing.Document document = new DocumentFormat.OpenXml.Wordprocessing.Document();


                Template t = new Template();

                    MainDocumentPart mainPart = doc.AddMainDocumentPart(); 
                    StyleDefinitionsPart stylePart = mainPart.AddNewPart<StyleDefinitionsPart>();
                    // Styles are generated before the body is added, so both branches get the same
                    // style part.
                    generateStyle.GenerateContentStyle(stylePart);
                
                // An empty template path selects the built-in layout; any other value selects the
                // template branch.
                if (Options.Word.TemplatePath == "")
                {
                    
                    document.Append(fullDoc.GetFullDocument(dsRead, mainPart));

                    mainPart.Document = document;
                }
                else
                {
                    // In the template branch the body stays empty, which still gives a valid saved
                    // package before CreateTemplate works on the same path.
                    mainPart.Document = new DocumentFormat.OpenXml.Wordprocessing.Document();
                }
                mainPart.Document.Save();
                // The package is closed before the same file is passed to the template code and to
                // the shell.
                doc.Close();

                
                if (Options.Word.TemplatePath != "")
                { 
                    t.CreateTemplate(Options.Word.TemplatePath, filepath, dsRead);

                }
                OpenWord(filepath);
                }

            }
            catch(System.IO.IOException ioex)
            {
                IxsaLix.Diagnostics.ErrorReporting.ReportError(ioex);
                IxsaLix.Dialogs.SipDialog.Show(LngSelect.LocalisationDb.GetLng(7089), "SIP", System.Windows.Forms.MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                IxsaLix.Diagnostics.ErrorReporting.ReportError(ex);
                Console.WriteLine(ex.ToString());
                // Blocks until a line is entered on the console.
                Console.ReadLine();
            }
        }

        void OpenWord(string filepath)
        {
                try
                {
                    // Passing a file path asks the shell to open it with the program registered
                    // for its type; any failure is only reported.
                    System.Diagnostics.Process.Start(filepath);
                }
                catch (System.Exception ex)
                {
                    IxsaLix.Diagnostics.ErrorReporting.ReportError(ex);
                }
        }
    }
}
