/*
 * Pairs a worksheet name with a directive name; the list type is the collection that
 * WorkbookPublishingInfo serializes.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Evdavia.NET.Publishing
{
    public class WorksheetPublishingDirectiveLink
    {
        public string SheetName { set; get; }

        public string PublishingDirectiveName { set; get; }

    }

    public class WorksheetPublishingDirectiveLinkList : List<WorksheetPublishingDirectiveLink>
    {
    }
    
}
