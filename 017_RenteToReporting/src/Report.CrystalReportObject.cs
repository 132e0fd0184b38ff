/*
 * Wraps one named object in a report held by a report client document and exposes its position,
 * size, alignment, border styles and can-grow flag as COM-visible integer properties. Only the
 * object's name is kept, so every getter looks the object up again through ReportObject. Every
 * setter first calls Load, which fetches the current object and a deep clone of it. It then
 * changes the clone and calls Save, which passes both the original and the clone to the object
 * controller's Modify. Load must run before Save, because Save uses the two fields that Load
 * fills. Boolean settings come back as 0 for false and -1 for true.
 */
namespace RenteTo.Reporting
{
    using CrystalDecisions.ReportAppServer.ClientDoc;
    using CrystalDecisions.ReportAppServer.Controllers;
    using CrystalDecisions.ReportAppServer.DataDefModel;
    using CrystalDecisions.ReportAppServer.ReportDefModel;
    using System;
    using System.Runtime.InteropServices;

    [ComVisible(true), Guid("FA3277CB-786A-41CD-A009-A0DF2DC7F712")]
    public class CrystalReportObject
    {
        /// <summary>
        /// Document that owns the object; every lookup and modification goes through its report
        /// definition controller.
        /// </summary>
        internal ISCDReportClientDocument _reportClientDocument;
        /// <summary>
        /// Lookup key for the object. The Name setter keeps it in step with the object's real name.
        /// </summary>
        internal string _reportObjectName;
        /// <summary>
        /// Object as it stood when Load last ran. Save passes it to Modify as the object to
        /// replace.
        /// </summary>
        private ISCRReportObject _currentReportObject;
        /// <summary>
        /// Deep clone made by Load; setters edit this copy before Save hands it to Modify.
        /// </summary>
        internal ISCRReportObject _modifiedReportObject;

        /// <summary>
        /// Only the name is stored, not the passed object, so later reads see changes that were
        /// made through the controller.
        /// </summary>
        internal CrystalReportObject(ISCDReportClientDocument reportClientDocument, ISCRReportObject reportObject)
        {
            this._reportClientDocument = reportClientDocument;
            this._reportObjectName = reportObject.Name;
        }

        /// <summary>
        /// Sets Arial, size 10, not bold. The caller must make sure Font is present; CrystalSection
        /// creates FontColor before calling this.
        /// </summary>
        internal static void SetFontDefaults(FontColor fontColor)
        {
            fontColor.Font.Name = "Arial";
            fontColor.Font.Size = 10M;
            fontColor.Font.Bold = false;
        }

        /// <summary>
        /// Each access searches the report definition by name, so the result is always current and
        /// never cached.
        /// </summary>
        internal ISCRReportObject ReportObject
        {
            get
            {
                return this._reportClientDocument.ReportDefController.ReportDefinition.FindObjectByName(this._reportObjectName);
            }
        }

        /// <summary>
        /// Both the original and its clone are kept for the next Save; the clone is returned so
        /// that the caller can change it.
        /// </summary>
        internal ISCRReportObject Load()
        {
            this._currentReportObject = this._reportClientDocument.ReportDefController.ReportDefinition.FindObjectByName(this._reportObjectName);
            this._modifiedReportObject = this._currentReportObject.Clone(true);
            return this._modifiedReportObject;
        }

        /// <summary>
        /// Uses the pair stored by the latest Load, so a Load must come first.
        /// </summary>
        internal void Save()
        {
            this._reportClientDocument.ReportDefController.ReportObjectController.Modify(this._currentReportObject, this._modifiedReportObject);
        }

        public string Name
        {
            get
            {
                Report.Trace(this, new object[0]);
                return this._reportObjectName;
            }
            // The key is updated only after Save. Until then, Load and Save still find the object
            // under its old name.
            set
            {
                Report.Trace(this, new object[] { value });
                this.Load().Name = value;
                this.Save();
                this._reportObjectName = value;
            }
        }

        public int Top
        {
            get
            {
                Report.Trace(this, new object[0]);
                return this.ReportObject.Top;
            }
            set
            {
                Report.Trace(this, new object[] { value });
                this.Load().Top = value;
                this.Save();
            }
        }

        public int Left
        {
            get
            {
                Report.Trace(this, new object[0]);
                return this.ReportObject.Left;
            }
            set
            {
                Report.Trace(this, new object[] { value });
                this.Load().Left = value;
                this.Save();
            }
        }

        public int Width
        {
            get
            {
                Report.Trace(this, new object[0]);
                return this.ReportObject.Width;
            }
            set
            {
                Report.Trace(this, new object[] { value });
                this.Load().Width = value;
                this.Save();
            }
        }

        public int Height
        {
            get
            {
                Report.Trace(this, new object[0]);
                return this.ReportObject.Height;
            }
            set
            {
                Report.Trace(this, new object[] { value });
                this.Load().Height = value;
                this.Save();
            }
        }

        public int HorizontalAlignment
        {
            get
            {
                Report.Trace(this, new object[0]);
                return (int) this.ReportObject.Format.HorizontalAlignment;
            }
            // The integer is cast directly to CrAlignmentEnum, so callers pass the enum's numeric
            // values.
            set
            {
                Report.Trace(this, new object[] { value });
                this.Load().Format.HorizontalAlignment = (CrAlignmentEnum) value;
                this.Save();
            }
        }

        public int TopLineStyle
        {
            get
            {
                Report.Trace(this, new object[0]);
                return (int) this.ReportObject.Border.TopLineStyle;
            }
            // Before applying a visible style, the setter raises Top to a minimum: 40 for single,
            // dash or dot, and 80 for double. Other styles leave Top alone. For example, Top 10
            // with double becomes 80, while Top 120 stays 120. Both the Top change and the style
            // change go in the same Modify.
            set
            {
                Report.Trace(this, new object[] { value });
                CrLineStyleEnum topLineStyle = (CrLineStyleEnum) value;
                ISCRReportObject load = this.Load();
                switch (topLineStyle)
                {
                    case CrLineStyleEnum.crLineStyleSingle:
                    case CrLineStyleEnum.crLineStyleDash:
                    case CrLineStyleEnum.crLineStyleDot:
                        if (load.Top < 40)
                        {
                            load.Top = 40;
                        }
                        break;

                    case CrLineStyleEnum.crLineStyleDouble:
                        if (load.Top < 80)
                        {
                            load.Top = 80;
                        }
                        break;
                }
                load.Border.TopLineStyle = topLineStyle;
                this.Save();
            }
        }

        public int BottomLineStyle
        {
            get
            {
                Report.Trace(this, new object[0]);
                return (int) this.ReportObject.Border.BottomLineStyle;
            }
            // Unlike TopLineStyle, this setter does not adjust Top or any other position.
            set
            {
                Report.Trace(this, new object[] { value });
                this.Load().Border.BottomLineStyle = (CrLineStyleEnum) value;
                this.Save();
            }
        }

        /// <summary>
        /// Returns -1 for true and 0 for false.
        /// </summary>
        public int EnableCanGrow
        {
            get
            {
                Report.Trace(this, new object[0]);
                if (!this.ReportObject.Format.EnableCanGrow)
                {
                    return 0;
                }
                return -1;
            }
            // Any nonzero value turns can-grow on, so 1 and -1 both mean true.
            set
            {
                Report.Trace(this, new object[] { value });
                this.Load().Format.EnableCanGrow = value != 0;
                this.Save();
            }
        }
    }
}
