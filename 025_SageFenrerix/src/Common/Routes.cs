namespace Sage.Fenrerix.Common
{
    using System.Collections.Generic;
    using System.Linq;

    /// <summary>
    /// Stores all API route information.
    /// </summary>
    /// <remarks>
    /// All endpoints function in the following way:
    /// Each endpoint functions as a collection is untyped and for the most part general in it's purpose.
    /// These endpoints represent the foundation of the api.
    /// </remarks>
    public static class Routes
    {
        /// <summary>
        /// Create or Update a User object, the unique id should be used as the identifier when supplying an update request.
        /// </summary>
        public const string UserCreate = "/v2/users";

        /// <summary>
        /// Get all User objects
        /// </summary>
        public const string UsersGet = "/v2/users";

        /// <summary>
        /// Sets or gets the user api key
        /// </summary>
        public const string UserGenerateKey = "/v2/users/{0}/generateuserapikey";

        /// <summary>
        /// Get a User object
        /// </summary>
        public const string UserGet = "/v2/users/{0}";

        /// <summary>
        /// Update a User object
        /// </summary>
        public const string UserUpdate = "/v2/users/{0}";

        /// <summary>
        /// Delete a User object
        /// </summary>
        public const string UserDelete = "/v2/users/{0}";

        /// <summary>
        /// Get the User object of the current User
        /// </summary>
        public const string UserMe = "/v2/users/me";

        /// <summary>
        /// Gets all QuickInvoice objects.
        /// </summary>
        public const string QuickInvoicesGet = "/v2/quickinvoices";

        /// <summary>
        /// Create a Quick Invoice object.
        /// </summary>
        public const string QuickInvoiceCreate = "/v2/quickinvoices";

        /// <summary>
        /// Gets a QuickInvoice object.
        /// </summary>
        public const string QuickInvoiceGet = "/v2/quickinvoices/{0}";

        /// <summary>
        /// Update a QuickInvoice object.
        /// </summary>
        public const string QuickInvoiceUpdate = "/v2/quickinvoices/{0}";

        /// <summary>
        /// Deletes a QuickInvoice object.
        /// </summary>
        public const string QuickInvoiceDelete = "/v2/quickinvoices/{0}";

        /// <summary>
        /// Upload a file to the QuickInvoice object.
        /// </summary>
        public const string QuickInvoiceFilesCreate = "/v2/quickinvoices/{0}/files";

        /// <summary>
        /// Delete a file from the QuickInvoice object.
        /// </summary>
        public const string QuickInvoiceFilesDelete = "/v2/quickinvoices/{0}/files/{1}";

        /// <summary>
        /// Resends the email of a previously sent QuickInvoice object.
        /// </summary>
        public const string QuickInvoiceResendEmail = "/v2/quickinvoices/{0}/resend";

        /// <summary>
        /// Gets all Contact objects.
        /// </summary>
        public const string ContactsGet = "/v2/contacts";

        /// <summary>
        /// Create a contact object.
        /// </summary>
        public const string ContactCreate = "/v2/contacts";

        /// <summary>
        /// Gets a Contact object.
        /// </summary>
        public const string ContactGet = "/v2/contacts/{0}";

        /// <summary>
        /// Gets a list of Notes for a Contact.
        /// </summary>
        public const string ContactNotes = "/v2/contacts/{0}/notes";

        /// <summary>
        /// Update a Contact.
        /// </summary>
        public const string ContactUpdate = "/v2/contacts/{0}";

        /// <summary>
        /// Delete a contact.
        /// </summary>
        public const string ContactDelete = "/v2/contacts/{0}";

        /// <summary>
        /// Get all Location objects.
        /// </summary>
        public const string LocationsGet = "/v2/locations";

        /// <summary>
        /// Create a new Location.
        /// </summary>
        public const string LocationCreate = "/v2/locations";

        /// <summary>
        /// Get a Location
        /// </summary>
        public const string LocationGet = "/v2/locations/{0}";

        /// <summary>
        /// Update a Location
        /// </summary>
        public const string LocationUpdate = "/v2/locations/{0}";

        /// <summary>
        /// Delete a Location
        /// </summary>
        public const string LocationDelete = "/v2/locations/{0}";

        /// <summary>
        /// Get all Transaction objects
        /// </summary>
        public const string TransactionsGet = "/v2/transactions";

        /// <summary>
        /// Get a Transaction objects
        /// </summary>
        public const string TransactionGet = "/v2/transactions/{0}";

        /// <summary>
        /// Gets all note objects.
        /// </summary>
        public const string NotesGet = "/v2/notes";

        /// <summary>
        /// Create a Note.
        /// </summary>
        public const string NoteCreate = "/v2/notes";

        /// <summary>
        /// Gets a Note.
        /// </summary>
        public const string NoteGet = "/v2/notes/{0}";

        /// <summary>
        /// Update a Note.
        /// </summary>
        public const string NoteUpdate = "/v2/notes/{0}";

        /// <summary>
        /// Deletes a Note.
        /// </summary>
        public const string NoteDelete = "/v2/notes/{0}";

        /// <summary>
        /// Gets all QuickInvoiceSetting objects
        /// </summary>
        public const string QuickInvoiceSettingsGet = "/v2/quickinvoicesettings";

        /// <summary>
        /// Create a QuickInvoiceSetting objects
        /// </summary>
        public const string QuickInvoiceSettingCreate = "/v2/quickinvoicesettings";

        /// <summary>
        /// Get a QuickInvoiceSetting object
        /// </summary>
        public const string QuickInvoiceSettingGet = "/v2/quickinvoicesettings/{0}";

        /// <summary>
        /// Update a QuickInvoiceSetting object
        /// </summary>
        public const string QuickInvoiceSettingUpdate = "/v2/quickinvoicesettings/{0}";

        /// <summary>
        /// Delete a QuickInvoiceSetting object
        /// </summary>
        public const string QuickInvoiceSettingDelete = "/v2/quickinvoicesettings/{0}";

        /// <summary>
        /// These are the accepted paths
        /// </summary>
        public static List<string> ValidPaths = new List<string>
                        {
                            UserCreate,
                            QuickInvoicesGet,
                            ContactsGet,
                            LocationsGet,
                            TransactionsGet,
                            NotesGet,
                            QuickInvoiceSettingsGet
                        };
    }
}
