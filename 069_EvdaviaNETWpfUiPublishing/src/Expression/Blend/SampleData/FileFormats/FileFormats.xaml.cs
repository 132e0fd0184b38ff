/*
 * Blend design-time sample data: a bindable object that exposes an observable collection of Item
 * entries, which the constructor tries to fill by loading a XAML resource into this instance.
 */
using System;
using System.ComponentModel;
using System.Windows;

namespace Expression.Blend.SampleData.FileFormats
{
    public class FileFormats : INotifyPropertyChanged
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

        private ItemCollection _Collection = new ItemCollection();
        public FileFormats()
        {
            // Loads only when the resource stream is found, and any exception is swallowed, so a
            // failed load leaves Collection empty instead of throwing.
            try
            {
                System.Uri resourceLocater = new System.Uri("/Distribution.Screens;component/SampleData/FileFormats/FileFormats.xaml", System.UriKind.Relative);
                if (Application.GetResourceStream(resourceLocater) != null)
                {
                    Application.LoadComponent(this, resourceLocater);
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Read-only, so bindings always see the single collection created with the object.
        /// </summary>
        public ItemCollection Collection
        {
            get
            {
                return this._Collection;
            }
        }
    }
}
