/*
 * Lists the column format kinds as COM-visible integer codes 0 through 7, with cftNone as 0.
 */
namespace ObtaNor
{
    [System.Runtime.InteropServices.Guid("BCFDC153-5033-445A-896B-E7F100426CA7")]
    public enum ColumnFormatType
    {
        cftNone = 0,
        cftUpper = 1,
        cftLower = 2,
        cftNameValue = 3,
        cftDate = 4,
        cftCurrency = 5,
        cftNumeric = 6,
        cftBoolean = 7
    }

}
