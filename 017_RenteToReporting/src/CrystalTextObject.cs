/*
 * Exposes a Crystal Reports text object to COM clients, letting them read and change its boldness,
 * font size and text. Changes go through the base class: each setter calls Load() to get the
 * object, edits it, then calls Save(), while the getters read ReportObject without loading it.
 * SetText replaces the whole paragraph content with a single plain-text element and saves twice,
 * so the font and format captured before the change can be written back afterwards.
 */
namespace RenteTo.Reporting
{
	using System;
	using System.Runtime.InteropServices;
	using System.Windows.Forms;
	using System.Diagnostics;
	using System.Drawing;
	using System.Drawing.Imaging;
	using System.Drawing.Printing;
	using CrystalDecisions.Shared;
	using CrystalDecisions.ReportAppServer;
	using CrystalDecisions.ReportAppServer.Controllers;


	/// <summary>
	/// The fixed Guid gives the class a stable COM identity for clients that bind to it.
	/// </summary>
	[ComVisible(true),Guid("3CD151A7-D4E8-4D20-A5C8-EC72202FE9D6")]
	public class CrystalTextObject:RenteTo.Reporting.CrystalReportObject
	{
		/// <summary>
		/// Internal, so instances are created only by code in this assembly; both arguments pass
		/// straight to the base class.
		/// </summary>
		internal CrystalTextObject(CrystalDecisions.ReportAppServer.ClientDoc.ISCDReportClientDocument reportClientDocument,CrystalDecisions.ReportAppServer.ReportDefModel.ISCRTextObject textObject):base(reportClientDocument,textObject)
		{
		}
		/// <summary>
		/// Uses the COM boolean convention: the getter returns -1 for bold and 0 otherwise, and the
		/// setter treats 0 as false and any other value, such as 1 or -1, as true.
		/// </summary>
		public int FontBold 
		{ 
			set 
			{ 
				Report.Trace(this,value);
				var textObject = (CrystalDecisions.ReportAppServer.ReportDefModel.ISCRTextObject) Load();
				textObject.FontColor.Font.Bold = (value==0)?false:true; 
				Save();
			}
			get 
			{ 
				Report.Trace(this);
				var textObject = (CrystalDecisions.ReportAppServer.ReportDefModel.ISCRTextObject) ReportObject;
				return (textObject.FontColor.Font.Bold?-1:0); 
			}
		}
		public decimal FontSize 
		{ 
			set 
			{ 
				Report.Trace(this,value);
				var textObject = (CrystalDecisions.ReportAppServer.ReportDefModel.ISCRTextObject) Load();
				// No range check is made here; the value goes straight into the font.
				textObject.FontColor.Font.Size = (decimal) value; 
				Save();
			}
			get 
			{ 
				Report.Trace(this);
				var textObject = (CrystalDecisions.ReportAppServer.ReportDefModel.ISCRTextObject) ReportObject;
				return  textObject.FontColor.Font.Size;
			}
		}
		/// <summary>
		/// Builds the nesting paragraphs, then one paragraph, then its elements, then one text
		/// element, so any earlier content of the object is replaced by this single run of text.
		/// </summary>
		public void SetText(string text) 
		{
            Report.Trace(this, text);
            // construct a paragraph
            var paragraphTextElement = new CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphTextElementClass();
			paragraphTextElement.Text = text;
			paragraphTextElement.Kind = CrystalDecisions.ReportAppServer.ReportDefModel.CrParagraphElementKindEnum.crParagraphElementKindText;
            var paragraphTextElements = new CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphElementsClass();
			paragraphTextElements.Add(paragraphTextElement);
            var paragraph = new CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphClass();
			paragraph.ParagraphElements = paragraphTextElements;
            var paragraphs = new CrystalDecisions.ReportAppServer.ReportDefModel.ParagraphsClass();
			paragraphs.Add(paragraph);
			var textObject = (CrystalDecisions.ReportAppServer.ReportDefModel.ISCRTextObject) Load();

            // we need to copy the font color and format data and restore it after the
            // paragraph is set.  The CrystalReports engine resets these settings when
            // setting the paragraphs value.
            CrystalDecisions.ReportAppServer.ReportDefModel.FontColor savedFonts = null;
            // If the object has no font, the base class defaults are used, so the restore step
            // below always has a font to write back.
            if (textObject.FontColor != null)
            {
                savedFonts = textObject.FontColor.Clone(true);
            }
            else
            {
                savedFonts = new CrystalDecisions.ReportAppServer.ReportDefModel.FontColorClass();
                CrystalReportObject.SetFontDefaults(savedFonts);
            }
            CrystalDecisions.ReportAppServer.ReportDefModel.ObjectFormat savedFormat = null;
            if (textObject.Format != null)
            {
                savedFormat = textObject.Format.Clone(true);
            }
            else
            {
                savedFormat = new CrystalDecisions.ReportAppServer.ReportDefModel.ObjectFormatClass();
            }

            // set the paragraph.
            textObject.Paragraphs = paragraphs;

            // The first Save commits the new paragraphs. The object is then loaded again so the
            // restored font and format go onto the saved state, and the second Save commits them.
            Save();

            // restore format and fonts.
            textObject = (CrystalDecisions.ReportAppServer.ReportDefModel.ISCRTextObject)Load();
            textObject.FontColor = savedFonts;
            textObject.Format = savedFormat;

            Save();
		}
	}
}
