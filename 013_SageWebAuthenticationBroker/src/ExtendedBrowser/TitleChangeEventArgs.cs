using System;

namespace Sage.WebAuthenticationBroker.ExtendedBrowser
{
    /// <summary>
    /// EventArgs for a <see cref="WebBrowser"/> TitleChange event.
    /// </summary>
    public class TitleChangeEventArgs : EventArgs
    {
        /// <summary>
        ///     Constructor for TitleChangedEvent
        /// </summary>
        /// <param name="title"></param>
        public TitleChangeEventArgs(string title)
        {
            // The title is stored exactly as given. Null or empty values are not rejected, so
            // handlers should allow for either.
            Title = title;
        }

        /// <summary>
        /// Gets the text of the document title.
        /// </summary>
        /// <returns>The title of the <see cref="WebBrowser"/> control associated with this event.</returns>
        public string Title { get; private set; }
    }
}
