/*
 * Adds a file by document file name, or deletes one by id, under the quick invoice given by
 * QuickInvoiceId.
 */
using Sage.Fenrerix.Models;
using System.Threading.Tasks;

namespace Sage.Fenrerix.Interfaces
{
    public interface IQuickInvoiceFiles
    {
        Task<FileEntity> Add(string documentFileName);

        Task Delete(string fileId);

        string QuickInvoiceId { get; }
    }
}
