namespace PackageTrack.Interfaces
{
    public interface ITrackingNumber
    {
        /// <summary>
        /// Given a tracking number, returns a string containing the url to track.
        /// </summary>
        /// <param name="trackingNumber">The tracking number from the package.</param>
        string Parse(string trackingNumber);
        /// <summary>
        /// Returns an HTML anchor that links to the tracking URL, using the number as its text.
        /// </summary>
        string ParseToHtml(string trackingNumber);
    }
}
