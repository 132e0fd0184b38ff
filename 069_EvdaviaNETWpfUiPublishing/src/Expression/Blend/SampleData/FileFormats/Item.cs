/*
 * One sample-data entry holding a FileFormats string that starts empty and tells bindings through
 * PropertyChanged when it changes.
 */
using System;
using System.ComponentModel;

namespace Expression.Blend.SampleData.FileFormats
{
    public class Item : INotifyPropertyChanged
    {
        #region INotifyPropertyChanged Members

        public event PropertyChangedEventHandler PropertyChanged;

        protected virtual void OnPropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
        #endregion INotifyPropertyChanged Members

        private string _FileFormats = String.Empty;
        public Item()
        {
        }

        public string FileFormats
        {
            get
            {
                return this._FileFormats;
            }
            set
            {
                // Raises PropertyChanged only when the new string differs in value, so assigning
                // the same text twice sends a single notification.
                if (this._FileFormats != value)
                {
                    this._FileFormats = value;
                    this.OnPropertyChanged("FileFormats");
                }
            }
        }
    }
}
