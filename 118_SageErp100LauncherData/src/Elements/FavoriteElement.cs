/*
 * A user-defined copy of another launcher element, built with CopyFrom rather than parsed, since
 * LoadValues refuses to parse. After the data fields are copied, tooltip text is chosen by type.
 * IdList items keep the source tooltip or fall back to its location, links describe their address,
 * and other types prefer the source location.
 */
using System;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.Data;
namespace Sage.Erp100.Launcher.Data.Elements {
    public class FavoriteElement : BaseElement {
        protected override void LoadValues(string[] values) {
            throw new NotSupportedException();
        }
        public FavoriteElement() {
            IsUserDefined = true;
        }
        public override void CopyFrom(ILauncherElement source) {
            if (source == null) {
                return;
            }
            base.CopyFrom(source);
            // ElementType has just been copied from the source, so these branches follow the
            // source's type.
            if (ElementType == ElementType.IdList) {
                TipContent = String.IsNullOrEmpty(source.TipContent) ? source.Location : source.TipContent;
            } else if (ElementType == ElementType.Link) {
                if (!String.IsNullOrEmpty(SubDescription)) {
                    // SubDescription "Daily sales" with command "report.pdf" gives "Daily sales",
                    // a blank line, then "Link to address report.pdf".
                    TipContent = SubDescription + "\r\n\r\nLink to address " + source.TaskCommand;
                } else {
                    TipContent = "Link to address " + source.TaskCommand;
                }
            } else {
                TipContent = String.IsNullOrEmpty(source.Location) ? source.TipContent : source.Location;
            }
            IsUserDefined = true;
        }
        public override string TipContent { get; set; }
    }
}
