/*
 * Design-time type converters let a property grid show flag-style enum values as readable names
 * and turn edited text back into flags. Each flag converter's ConvertTo reads the current value
 * from the context's property descriptor, not from its value argument. It tests the bits in
 * ascending order, joins the matching names with semicolons and trims the last one. ConvertFrom
 * looks for known names in the text and ORs in the matching member. The bit-to-name table in
 * ConvertTo and the name-to-member chain in ConvertFrom have to be edited together. Two other
 * converters offer a fixed list of ribbon tab-set names and a display-only conversion.
 */
namespace ObroVik.MSO {
	using System;
	using System.Windows.Forms;

	/// <summary>
	/// Shows a set of inspector item kinds as semicolon-separated names and parses that text back.
	/// The bit for each name must match the OBDELIXOlInspectorItemTypes value that ConvertFrom ORs in
	/// for it.
	/// </summary>
	internal class OBDELIXOlInspectorItemTypesConvertor : System.ComponentModel.TypeConverter {
		/// <summary>
		/// Reports true for every destination type, but ConvertTo only builds text itself for
		/// string and passes every other destination to the base converter.
		/// </summary>
		public override bool CanConvertTo(System.ComponentModel.ITypeDescriptorContext context, Type sourceType) {
			return true;
		}

		public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, 
			System.Globalization.CultureInfo culture, object value, Type destinationType) {
			if (destinationType == typeof(System.String)) {
				// Needs a context whose PropertyDescriptor and Instance are set, because the
				// displayed value is read from the property. The cast unboxes, so the property
				// must hold a long or an enum whose underlying type is long, or it throws
				// InvalidCastException.
				long val = (long)context.PropertyDescriptor.GetValue(context.Instance);
				// Each set bit adds its name and a semicolon, lowest bit first, and bits missing
				// from this table are skipped. Example: val = 5 sets bits 1 and 4, giving
				// "Recipient;MeetingRequest;". Report, the last entry, has no semicolon of its
				// own.
				string s = ((val & 1) == 1 ? "Recipient;" : "") +
					((val & 2) == 2 ? "Appointment;" : "") +
					((val & 4) == 4 ? "MeetingRequest;" : "") +
					((val & 8) == 8 ? "MeetingCancellation;" : "") +
					((val & 16) == 16 ? "MeetingResponseNegative;" : "") +
					((val & 32) == 32 ? "MeetingResponsePositive;" : "") +
					((val & 64) == 64 ? "MeetingResponseTentative;" : "") +
					((val & 128) == 128 ? "Contact;" : "") +
					((val & 256) == 256 ? "Journal;" : "") +
					((val & 512) == 512 ? "Mail;" : "") +
					((val & 1024) == 1024 ? "Post;" : "") +
					((val & 2048) == 2048 ? "Task;" : "") +
					((val & 4096) == 4096 ? "TaskRequest;" : "") +
					((val & 8192) == 8192 ? "TaskRequestUpdate;" : "") +
					((val & 16384) == 16384 ? "TaskRequestAccept;" : "") +
					((val & 32768) == 32768 ? "TaskRequestDecline;" : "") +
					((val & 65536) == 65536 ? "DistributionList;" : "") +
					((val & 131072) == 131072 ? "Report" : "");
				// Output ends in a semicolon unless Report was the last name added. Removing it
				// turns "Recipient;MeetingRequest;" into "Recipient;MeetingRequest".
				if (s.Length > 0) {
					if (s[s.Length - 1] == ';') {
						s = s.Remove(s.Length - 1, 1);
					}
				}
				else {
					// No listed bit is set, so the grid shows Unknown instead of an empty cell.
					// That word matches no branch in ConvertFrom, so it parses back to olUnknown.
					s = "Unknown";
				}
				return s;
			}
			return base.ConvertTo(context, culture, value, destinationType);
		}

		/// <summary>
		/// Accepts every source type here, though ConvertFrom parses only strings and hands
		/// anything else to the base converter.
		/// </summary>
		public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, Type sourceType) {
			return true;
		}

		public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value) {
			// Splits on semicolons and trims each piece, so "Mail; Task" and "Mail;Task" give the
			// same flags. Empty pieces from doubled or trailing separators and unrecognised words
			// add nothing. Repeating a name changes nothing, since ORing the same bit twice leaves
			// the value as it was.
			if (value is string) {
				// Starting value. Only recognised names OR bits into it, so an empty string or a
				// string with no known names returns olUnknown unchanged.
				OBDELIXOlInspectorItemTypes ty = OBDELIXOlInspectorItemTypes.olUnknown;
				string lst = value as string;
				string[] items = lst.Split(';');
				if (items.Length > 0) {
					for (int i = 0; i < items.Length; i++) {
						// Each piece is checked against the uppercase names through
						// Globals.CompareOBDELIXStrings, which decides how the match is made. The
						// chain is else-if, so one piece sets at most one flag.
						if (Globals.CompareOBDELIXStrings(items[i].Trim(), "RECIPIENT")) {
							ty |= OBDELIXOlInspectorItemTypes.olRecipient;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "APPOINTMENT")) {
							ty |= OBDELIXOlInspectorItemTypes.olAppointment;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "MEETINGREQUEST")) {
							ty |= OBDELIXOlInspectorItemTypes.olMeetingRequest;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "MEETINGCANCELLATION")) {
							ty |= OBDELIXOlInspectorItemTypes.olMeetingCancellation;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "MEETINGRESPONSENEGATIVE")) {
							ty |= OBDELIXOlInspectorItemTypes.olMeetingResponseNegative;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "MEETINGRESPONSEPOSITIVE")) {
							ty |= OBDELIXOlInspectorItemTypes.olMeetingResponsePositive;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "MEETINGRESPONSETENTATIVE")) {
							ty |= OBDELIXOlInspectorItemTypes.olMeetingResponseTentative;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "CONTACT")) {
							ty |= OBDELIXOlInspectorItemTypes.olContact;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "JOURNAL")) {
							ty |= OBDELIXOlInspectorItemTypes.olJournal;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "MAIL")) {
							ty |= OBDELIXOlInspectorItemTypes.olMail;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "POST")) {
							ty |= OBDELIXOlInspectorItemTypes.olPost;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "TASK")) {
							ty |= OBDELIXOlInspectorItemTypes.olTask;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "TASKREQUEST")) {
							ty |= OBDELIXOlInspectorItemTypes.olTaskRequest;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "TASKREQUESTUPDATE")) {
							ty |= OBDELIXOlInspectorItemTypes.olTaskRequestUpdate;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "TASKREQUESTACCEPT")) {
							ty |= OBDELIXOlInspectorItemTypes.olTaskRequestAccept;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "TASKREQUESTDECLINE")) {
							ty |= OBDELIXOlInspectorItemTypes.olTaskRequestDecline;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "DISTRIBUTIONLIST")) {
							ty |= OBDELIXOlInspectorItemTypes.olDistributionList;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "REPORT")) {
							ty |= OBDELIXOlInspectorItemTypes.olReport;
						}
					}
				}
				// The result is the enum value built from every recognised piece, in whatever
				// order they were typed.
				return ty;
			}
			// Non-string input goes to the base converter, which throws NotSupportedException for
			// types it cannot handle.
			return base.ConvertFrom(context, culture, value);
		}
	}

	/// <summary>
	/// Display-only converter: no ConvertTo override is present, so display goes through the base
	/// converter.
	/// </summary>
	internal class OBDELIXNewGuidConvertor : System.ComponentModel.TypeConverter {
		public override bool CanConvertTo(System.ComponentModel.ITypeDescriptorContext context, Type sourceType) {
			return true;
		}

		/// <summary>
		/// Refuses every source type, so this converter never turns typed text into a value.
		/// </summary>
		public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, Type sourceType) {
			return false;
		}
	}

	/// <summary>
	/// Same scheme as the inspector item converter, for ribbon kinds. Each name here must use the
	/// same bit as the OBDELIXRibbons member that ConvertFrom sets for it.
	/// </summary>
	internal class OBDELIXRibbonsConvertor : System.ComponentModel.TypeConverter {
		/// <summary>
		/// Reports true for every destination type, while only string destinations are built here.
		/// </summary>
		public override bool CanConvertTo(System.ComponentModel.ITypeDescriptorContext context, Type sourceType) {
			return true;
		}

		public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType) {
			if (destinationType == typeof(System.String)) {
				// Same precondition as the inspector item converter: a context with a property
				// descriptor and instance, and a property holding a long or a long-based enum.
				long val = (long)context.PropertyDescriptor.GetValue(context.Instance);
				// Bits 1 through 4194304 map in ascending order to the names below. Example: val =
				// 524289 is 1 + 524288, giving "OutlookMailRead;ExcelWorkbook;" before the trim.
				// PowerPointPresentation, the top bit, carries no semicolon.
				string s = ((val & 1) == 1 ? "OutlookMailRead;" : "") +
					((val & 2) == 2 ? "OutlookMailCompose;" : "") +
					((val & 4) == 4 ? "OutlookMeetingRequestRead;" : "") +
					((val & 8) == 8 ? "OutlookMeetingRequestSend;" : "") +
					((val & 16) == 16 ? "OutlookAppointment;" : "") +
					((val & 32) == 32 ? "OutlookContact;" : "") +
					((val & 64) == 64 ? "OutlookJournal;" : "") +
					((val & 128) == 128 ? "OutlookTask;" : "") +
					((val & 256) == 256 ? "OutlookDistributionList;" : "") +
					((val & 512) == 512 ? "OutlookReport;" : "") +
					((val & 1024) == 1024 ? "OutlookResend;" : "") +
					((val & 2048) == 2048 ? "OutlookResponseRead;" : "") +
					((val & 4096) == 4096 ? "OutlookResponseCompose;" : "") +
					((val & 8192) == 8192 ? "OutlookResponseCounterPropose;" : "") +
					((val & 16384) == 16384 ? "OutlookRSS;" : "") +
					((val & 32768) == 32768 ? "OutlookPostRead;" : "") +
					((val & 65536) == 65536 ? "OutlookPostCompose;" : "") +
					((val & 131072) == 131072 ? "OutlookSharingRead;" : "") +
					((val & 262144) == 262144 ? "OutlookSharingCompose;" : "") +
					((val & 524288) == 524288 ? "ExcelWorkbook;" : "") +
					((val & 1048576) == 1048576 ? "WordDocument;" : "") +
					((val & 2097152) == 2097152 ? "AccessDatabase;" : "") +
					((val & 4194304) == 4194304 ? "PowerPointPresentation" : "");
				// The trailing-semicolon trim turns "OutlookMailRead;ExcelWorkbook;" into
				// "OutlookMailRead;ExcelWorkbook".
				if (s.Length > 0) {
					if (s[s.Length - 1] == ';') {
						s = s.Remove(s.Length - 1, 1);
					}
				}
				else {
					// An empty selection shows "(None)". That text matches no name in ConvertFrom,
					// so it parses back to msrNone.
					s = "(None)";
				}
				return s;
			}
			return base.ConvertTo(context, culture, value, destinationType);
		}

		public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, Type sourceType) {
			return true;
		}

		/// <summary>
		/// Uses the same split-and-trim scheme as the inspector item parser: unknown, empty and
		/// repeated pieces add nothing new.
		/// </summary>
		public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value) {
			if (value is string) {
				// Starting value. Text with no recognised name returns msrNone unchanged.
				OBDELIXRibbons rb = OBDELIXRibbons.msrNone;
				string lst = value as string;
				string[] items = lst.Split(';');
				if (items.Length > 0) {
					for (int i = 0; i < items.Length; i++) {
						// Names must be given in full, host prefix included, since each piece is
						// compared as a whole through Globals.CompareOBDELIXStrings. The else-if
						// chain lets each piece set at most one flag.
						if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKMAILREAD")) {
							rb |= OBDELIXRibbons.msrOutlookMailRead;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKMAILCOMPOSE")) {
							rb |= OBDELIXRibbons.msrOutlookMailCompose;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKMEETINGREQUESTREAD")) {
							rb |= OBDELIXRibbons.msrOutlookMeetingRequestRead;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKMEETINGREQUESTSEND")) {
							rb |= OBDELIXRibbons.msrOutlookMeetingRequestSend;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKAPPOINTMENT")) {
							rb |= OBDELIXRibbons.msrOutlookAppointment;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKCONTACT")) {
							rb |= OBDELIXRibbons.msrOutlookContact;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKJOURNAL")) {
							rb |= OBDELIXRibbons.msrOutlookJournal;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKTASK")) {
							rb |= OBDELIXRibbons.msrOutlookTask;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKDISTRIBUTIONLIST")) {
							rb |= OBDELIXRibbons.msrOutlookDistributionList;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKREPORT")) {
							rb |= OBDELIXRibbons.msrOutlookReport;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKRESEND")) {
							rb |= OBDELIXRibbons.msrOutlookResend;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKRESPONSEREAD")) {
							rb |= OBDELIXRibbons.msrOutlookResponseRead;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKRESPONSECOMPOSE")) {
							rb |= OBDELIXRibbons.msrOutlookResponseCompose;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKRESPONSECOUNTERPROPOSE")) {
							rb |= OBDELIXRibbons.msrOutlookResponseCounterPropose;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKRSS")) {
							rb |= OBDELIXRibbons.msrOutlookRSS;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKPOSTREAD")) {
							rb |= OBDELIXRibbons.msrOutlookPostRead;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKPOSTCOMPOSE")) {
							rb |= OBDELIXRibbons.msrOutlookPostCompose;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKSHARINGREAD")) {
							rb |= OBDELIXRibbons.msrOutlookSharingRead;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "OUTLOOKSHARINGCOMPOSE")) {
							rb |= OBDELIXRibbons.msrOutlookSharingCompose;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "EXCELWORKBOOK")) {
							rb |= OBDELIXRibbons.msrExcelWorkbook;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "WORDDOCUMENT")) {
							rb |= OBDELIXRibbons.msrWordDocument;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "ACCESSDATABASE")) {
							rb |= OBDELIXRibbons.msrAccessDatabase;
						}
						else if (Globals.CompareOBDELIXStrings(items[i].Trim(), "POWERPOINTPRESENTATION")) {
							rb |= OBDELIXRibbons.msrPowerPointPresentation;
						}
					}
				}
				return rb;
			}
			return base.ConvertFrom(context, culture, value);
		}
	}

	/// <summary>
	/// Keeps a ribbon context as plain text and offers a fixed dropdown of tab-set names through
	/// the standard-values mechanism.
	/// </summary>
	internal class OBDELIXRibbonContextConverter : System.ComponentModel.CollectionConverter {
		public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, Type sourceType) {
			return true;
		}

		public override bool CanConvertTo(System.ComponentModel.ITypeDescriptorContext context, Type destinationType) {
			return true;
		}

		/// <summary>
		/// A string passes through unchanged, so a typed name outside the standard list is kept as
		/// is. Any other value, null included, becomes null.
		/// </summary>
		public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value) {
			if (value is String) {
				return (string)value;
			}
			return null;
		}

		/// <summary>
		/// Returns a string value as-is whatever destinationType is asked for. Non-string values
		/// give null and do not fall through to the base converter.
		/// </summary>
		public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType) {
			if (value is String) {
				return (string)value;
			}
			return null;
		}

		/// <summary>
		/// Builds a new list on each call. The names are grouped by host prefix, and the dropdown
		/// shows them in the order they are added here.
		/// </summary>
		public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context) {
			System.Collections.ArrayList aResultList = new System.Collections.ArrayList();
			aResultList.Add("Access.TabSetFormToolsLayout");
			aResultList.Add("Access.TabSetFormTools");
			aResultList.Add("Access.TabSetReportToolsLayout");
			aResultList.Add("Access.TabSetReportTools");
			aResultList.Add("Access.TabSetRelationshipTools");
			aResultList.Add("Access.TabSetQueryTools");
			aResultList.Add("Access.TabSetMacroTools");
			aResultList.Add("Access.TabSetPivotTableAccess");
			aResultList.Add("Access.TabSetPivotChartAccess");
			aResultList.Add("Access.TabSetTableToolsDatasheet");
			aResultList.Add("Access.TabSetTableToolsDesign");
			aResultList.Add("Access.TabSetAdpFunctionAndViewTools");
			aResultList.Add("Access.TabSetAdpStoredProcedure");
			aResultList.Add("Access.TabSetAdpSqlStatement");
			aResultList.Add("Access.TabSetAdpDiagram");
			aResultList.Add("Access.TabSetFormReportExtensibility");
			aResultList.Add("Excel.TabSetSmartArtTools");
			aResultList.Add("Excel.TabSetChartTools");
			aResultList.Add("Excel.TabSetDrawingTools");
			aResultList.Add("Excel.TabSetPictureTools");
			aResultList.Add("Excel.TabSetPivotTableTools");
			aResultList.Add("Excel.TabSetHeaderAndFooterTools");
			aResultList.Add("Excel.TabSetTableToolsExcel");
			aResultList.Add("Excel.TabSetPivotChartTools");
			aResultList.Add("Excel.TabSetInkTools");
			aResultList.Add("OutlookItem.TabSetSmartArtTools");
			aResultList.Add("OutlookItem.TabSetChartTools");
			aResultList.Add("OutlookItem.TabSetPictureTools");
			aResultList.Add("OutlookItem.TabSetDrawingToolsClassic");
			aResultList.Add("OutlookItem.TabSetWordArtTools");
			aResultList.Add("OutlookItem.TabSetDiagramTools");
			aResultList.Add("OutlookItem.TabSetOrganizationChartTools");
			aResultList.Add("OutlookItem.TabSetTextBoxTools");
			aResultList.Add("OutlookItem.TabSetTableTools");
			aResultList.Add("OutlookItem.TabSetEquationTools");
			aResultList.Add("OutlookItem.TabSetPictureToolsClassic");
			aResultList.Add("OutlookItem.TabSetInkTools");
			aResultList.Add("PowerPoint.TabSetSmartArtTools");
			aResultList.Add("PowerPoint.TabSetChartTools");
			aResultList.Add("PowerPoint.TabSetDrawingTools");
			aResultList.Add("PowerPoint.TabSetPictureTools");
			aResultList.Add("PowerPoint.TabSetTableTools");
			aResultList.Add("PowerPoint.TabSetSoundTools");
			aResultList.Add("PowerPoint.TabSetMovieTools");
			aResultList.Add("PowerPoint.TabSetCDAudioTools");
			aResultList.Add("PowerPoint.TabSetInkTools");
			aResultList.Add("Word.TabSetSmartArtTools");
			aResultList.Add("Word.TabSetChartTools");
			aResultList.Add("Word.TabSetPictureTools");
			aResultList.Add("Word.TabSetDrawingToolsClassic");
			aResultList.Add("Word.TabSetWordArtTools");
			aResultList.Add("Word.TabSetDiagramTools");
			aResultList.Add("Word.TabSetOrganizationChartTools");
			aResultList.Add("Word.TabSetTextBoxTools");
			aResultList.Add("Word.TabSetTableTools");
			aResultList.Add("Word.TabSetHeaderAndFooterTools");
			aResultList.Add("Word.TabSetEquationTools");
			aResultList.Add("Word.TabSetPictureToolsClassic");
			aResultList.Add("Word.TabSetInkTools");

			return new System.ComponentModel.TypeConverter.StandardValuesCollection(aResultList);
		}

		/// <summary>
		/// Offers the list only when the context carries an instance. With no instance the grid
		/// shows no dropdown.
		/// </summary>
		public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context) {
			if (context.Instance != null) {
				return true;
			}
			return false;
		}
	}

	/// <summary>
	/// Converts a two-bit window choice to and from text.
	/// </summary>
	internal class ADXCTPOutlookWindowsConvertor : System.ComponentModel.TypeConverter {
		/// <summary>
		/// Reports true for every destination type, while only string destinations are built here.
		/// </summary>
		public override bool CanConvertTo(System.ComponentModel.ITypeDescriptorContext context, Type sourceType) {
			return true;
		}

		public override object ConvertTo(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType) {
			if (destinationType == typeof(string)) {
				string tmp = string.Empty;
				// This cast is to int, unlike the long casts in the other converters, so the
				// property must hold an int or an int-based enum. The same context precondition
				// applies.
				int val = (int)context.PropertyDescriptor.GetValue(context.Instance);
				// Example: val = 3 gives "Explorers;Inspectors;", trimmed to
				// "Explorers;Inspectors". A value of 0 falls through to "(None)".
				tmp = ((val & 1) == 1 ? "Explorers;" : "") +
					((val & 2) == 2 ? "Inspectors;" : "");
				if (tmp.Length > 0) {
					if (tmp[tmp.Length - 1] == ';') {
						tmp = tmp.Remove(tmp.Length - 1, 1);
					}
				}
				else {
					tmp = "(None)";
				}
				return tmp;
			}
			return base.ConvertTo(context, culture, value, destinationType);
		}

		public override bool CanConvertFrom(System.ComponentModel.ITypeDescriptorContext context, Type sourceType) {
			return true;
		}

		/// <summary>
		/// Searches the whole text for each name instead of splitting it, so order and separators
		/// do not matter. Both ifs are independent, so one string can set both flags.
		/// </summary>
		public override object ConvertFrom(System.ComponentModel.ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value) {
			if (value is string) {
				// Starting value. "(None)" contains neither searched name, so it parses back to
				// olNone.
				ADXCTPOutlookWindow ty = ADXCTPOutlookWindow.olNone;
				string lst = value as string;
				// Globals.IndexOfOBDELIXString reports where the name occurs, and any non-negative
				// result sets the flag. A name embedded in a longer word would still count as a
				// match.
				if (Globals.IndexOfOBDELIXString(lst, "EXPLORERS") >= 0) {
					ty |= ADXCTPOutlookWindow.olExplorers;
				}
				if (Globals.IndexOfOBDELIXString(lst, "INSPECTORS") >= 0) {
					ty |= ADXCTPOutlookWindow.olInspectors;
				}
				return ty;
			}
			return base.ConvertFrom(context, culture, value);
		}
	}
}
