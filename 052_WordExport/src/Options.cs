/*
 * Holds the settings that steer the Word export: one flag per optional section or feature, plus
 * the template path, a highlighting schema, a name, extra fields, a count limit and a list of
 * comment states. Each public m_ field has a property that reads and writes it directly, with no
 * checks, so code may use either form and both see the same value. The static Word instance gives
 * the program one shared set of settings.
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Windows.Forms;

using BELTETO.TextHighlighting;
using SipServerComm;

namespace WordExport
{
	public class Options
	{
		public bool m_ExportTitle;
		public bool m_ExportImage;
		public bool m_ExportApplNo;
		public bool m_ExportLegalStatus;
		public bool m_ExportPriority;
		public bool m_ExportIpc;
		public bool m_ExportCpc;
		public bool m_ExportDocumentComment;
		public bool m_ExportAbstract;
		public bool m_ExportInventors;
		public bool m_ExportApplicants;
		public bool m_ExportDocNo;
		public bool m_ExportSegment;
		public bool m_ExportCorporateAbstract;
		public bool m_ExportFamily;
		public bool m_ExportLink;
		public bool m_ExportDirectory;
		/// <summary>
		/// Null until assigned; no default array is created.
		/// </summary>
		public AdditionalField[] m_exportFields;
		/// <summary>
		/// Defaults to 0, and no range is enforced here.
		/// </summary>
		public int m_MaxPatFamCnt;
		public bool m_ExportFigures;
		public bool m_ExportClaims;
		public bool m_ExportDescription;
		public bool m_EnableHighlighting;
		/// <summary>
		/// Starts as an empty string rather than null, as m_TemplatePath does.
		/// </summary>
		public string m_Name = "";
		/// <summary>
		/// Null until set; nothing in this class ties it to EnableHighlighting.
		/// </summary>
		public Schema m_TextHighlightingSchema;

		public bool m_CreateDirectory;
		public bool m_CreateHeader;
		public bool m_CreateFooter;

		public string m_TemplatePath = "";

		public bool m_lastDocCmt;
		public bool m_lastPatCmt;
		public bool m_highDocCmt;
		public bool m_PDFLink;
		/// <summary>
		/// Starts as an empty list, so CmtState on a new instance returns an empty list rather than
		/// null; the setter can still replace it with null.
		/// </summary>
		public List<string> m_cmtStat = new List<string>();
		#region public properties
		/// <summary>
		/// Each property below passes straight through to its backing field; a few names differ
		/// from their fields, such as exportFields and CmtState, which reads m_cmtStat.
		/// </summary>
		public bool ExportTitle
		{
			get { return m_ExportTitle; }
			set { m_ExportTitle = value; }
		}
		public bool ExportImage
		{
			get { return m_ExportImage; }
			set { m_ExportImage = value; }
		}
		public bool ExportApplNo
		{
			get { return m_ExportApplNo; }
			set { m_ExportApplNo = value; }
		}
		public bool ExportLegalStatus
		{
			get { return m_ExportLegalStatus; }
			set { m_ExportLegalStatus = value; }
		}
		public bool ExportPriority
		{
			get { return m_ExportPriority; }
			set { m_ExportPriority = value; }
		}
		public bool ExportIpc
		{
			get { return m_ExportIpc; }
			set { m_ExportIpc = value; }
		}
		public bool ExportCpc
		{
			get { return m_ExportCpc; }
			set { m_ExportCpc = value; }
		}
		public bool ExportDocumentComment
		{
			get { return m_ExportDocumentComment; }
			set { m_ExportDocumentComment = value; }
		}
		public bool ExportAbstract
		{
			get { return m_ExportAbstract; }
			set { m_ExportAbstract = value; }
		}
		public bool ExportInventors
		{
			get { return m_ExportInventors; }
			set { m_ExportInventors = value; }
		}
		public bool ExportApplicants
		{
			get { return m_ExportApplicants; }
			set { m_ExportApplicants = value; }
		}
		public bool ExportDocNo
		{
			get { return m_ExportDocNo; }
			set { m_ExportDocNo = value; }
		}
		public bool ExportSegment
		{
			get { return m_ExportSegment; }
			set { m_ExportSegment = value; }
		}
		public bool ExportCorporateAbstract
		{
			get { return m_ExportCorporateAbstract; }
			set { m_ExportCorporateAbstract = value; }
		}
		public bool ExportFamily
		{
			get { return m_ExportFamily; }
			set { m_ExportFamily = value; }
		}
		public bool ExportLink
		{
			get { return m_ExportLink; }
			set { m_ExportLink = value; }
		}
		public bool ExportDirectory
		{
			get { return m_ExportDirectory; }
			set { m_ExportDirectory = value; }
		}

		/// <summary>
		/// Returns the stored array itself, so changes to its elements are seen by every holder of
		/// these options.
		/// </summary>
		public AdditionalField[] exportFields
		{
			get { return m_exportFields; }
			set { m_exportFields = value; }
		}

		public int MaxPatFamCnt
		{
			get { return m_MaxPatFamCnt; }
			set { m_MaxPatFamCnt = value; }
		}
		public bool ExportFigures
		{
			get { return m_ExportFigures; }
			set { m_ExportFigures = value; }
		}
		public bool ExportClaims
		{
			get { return m_ExportClaims; }
			set { m_ExportClaims = value; }
		}
		public bool ExportDescription
		{
			get { return m_ExportDescription; }
			set { m_ExportDescription = value; }
		}
		public bool EnableHighlighting
		{
			get { return m_EnableHighlighting; }
			set { m_EnableHighlighting = value; }
		}
		public string Name
		{
			get { return m_Name; }
			set { m_Name = value; }
		}

		public BELTETO.TextHighlighting.Schema TextHighlightingSchema
		{
			get { return m_TextHighlightingSchema; }
			set { m_TextHighlightingSchema = value; }
		}
		public bool CreateDirectory
		{
			get { return m_CreateDirectory; }
			set { m_CreateDirectory = value; }
		}
		public bool CreateHeader
		{
			get { return m_CreateHeader; }
			set { m_CreateHeader = value; }
		}
		public bool CreateFooter
		{
			get { return m_CreateFooter; }
			set { m_CreateFooter = value; }
		}

		public string TemplatePath
		{
			get { return m_TemplatePath; }
			set { m_TemplatePath = value; }
		}

		/// <summary>
		/// The getter hands out the stored list, not a copy, so adding or removing entries through
		/// it changes these options directly.
		/// </summary>
		public List<string> CmtState
		{
			get { return m_cmtStat; }
			set { m_cmtStat = value; }
		}
		public bool LastDocCmt
		{
			get { return m_lastDocCmt; }
			set { m_lastDocCmt = value; }
		}
		public bool LastPatCmt
		{
			get { return m_lastPatCmt; }
			set { m_lastPatCmt = value; }
		}
		public bool HighDocCmt
		{
			get { return m_highDocCmt; }
			set { m_highDocCmt = value; }
		}
		public bool PDFLink
		{
			get { return m_PDFLink; }
			set { m_PDFLink = value; }
		}
		#endregion

		/// <summary>
		/// Created once, when the class is first used. Because this field is public and not
		/// readonly, assigning to it replaces the shared settings for every later reader, while new
		/// Options() elsewhere gives an independent set with default values.
		/// </summary>
		public static Options Word = new Options();
	}
}
