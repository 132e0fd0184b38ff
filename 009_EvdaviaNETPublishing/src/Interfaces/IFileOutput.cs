/*
 * Contract for output file settings: name, format, formula handling and separate distribution.
 */
namespace Evdavia.NET.Publishing.Interfaces
{
    public interface IFileOutput
    {
        string FileName { set; get; }
        eFileFormatInfo Format { set; get; }
        bool DistributeSeparateDocs { set; get; }
        eFileFormulasInfo Formulas { set; get; }
    }
}
