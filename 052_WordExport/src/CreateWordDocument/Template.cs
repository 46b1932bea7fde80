using System;
using System.IO;
using System.Linq;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;

namespace WordExport.CreateWordDocument
{
	internal class Template
	{
		/// <summary>
		/// Copies the template over destinationFile, overwriting any existing file, then appends
		/// the generated content to the copy.
		/// </summary>
		public void CreateTemplate(string sourceFile, string destinationFile, DataDownload dsRead)
		{
			// Errors are reported and printed but not rethrown, so callers cannot tell whether the
			// file was written.
			try
			{
				//Create a copy of the template file and open the copy
				FullDocument fullDocument = new FullDocument();
				File.Copy(sourceFile, destinationFile, true);

				using (WordprocessingDocument wordDoc =
					WordprocessingDocument.Open(destinationFile, true))
				{
					//Change the document type to Document
					wordDoc.ChangeDocumentType(WordprocessingDocumentType.Document);

					//Get a reference to the main document part.
					MainDocumentPart mainPart = wordDoc.MainDocumentPart;

					//Get a reference to the Document object
					Document doc = mainPart.Document;

					// Build new: a document holds one body, so the generated paragraphs and tables go
					// into the template's body, before its closing section properties.
					SectionProperties templSect = doc.Body.GetFirstChild<SectionProperties>();
					foreach (OpenXmlElement e in fullDocument.GetFullDocument(dsRead, mainPart).Elements().ToList())
					{
						doc.Body.InsertBefore(e.CloneNode(true), templSect);
					}

					//Save the main document
					mainPart.Document.Save();
				} 
			}
			catch (Exception e)
			{
				IxsaLix.Diagnostics.ErrorReporting.ReportError(e);
				Console.WriteLine(e.Message);
			}
			finally
			{
				// Blocks until a line is read from the console, on success and on failure alike.
				Console.ReadLine();
			}
		}
	}
}
