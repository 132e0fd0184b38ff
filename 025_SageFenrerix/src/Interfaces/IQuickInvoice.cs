/*
 * Exposes one quick invoice by its id together with access to its attached files.
 */
namespace Sage.Fenrerix.Interfaces
{
    public interface IQuickInvoice
    {
        IQuickInvoiceFiles Files { get; }

        string QuickInvoiceId { get; }
    }
}
