/*
 * Turns the files listed by PublishingDirectivesManager for a folder into name and path pairs in
 * an observable collection for WPF binding. Adding items notifies through the collection itself,
 * and replacing the whole collection raises PropertyChanged.
 */
namespace Evdavia.NET.WpfUi.Publishing
{
    using System;
    using System.Windows;
    using System.Windows.Controls;
    using System.ComponentModel;
    using System.Collections.ObjectModel;
    using Evdavia.NET.Publishing;


    public class DistMeta
    {
        public string Name { get; set; }
        public string DirPath { get; set; }

        public DistMeta(string name, string dirPath)
        {
            this.Name = name;
            this.DirPath = dirPath;
        }

    }

    public class ManageDistDirectivesBackEnd : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        void NotifyPropertyChanged(string info)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(info));
            }
        }

        private ObservableCollection<DistMeta> distDirectivesProperty = new ObservableCollection<DistMeta>();
        public ObservableCollection<DistMeta> DistDirectives
        {
            get { return this.distDirectivesProperty; }
            set
            {
                this.distDirectivesProperty = value;
                NotifyPropertyChanged("DistDirectives");
            }
        }

        public ManageDistDirectivesBackEnd()
        {
        }


        
        /// <summary>
        /// Appends to the existing collection without clearing it, so a second call for the same
        /// folder lists each file twice.
        /// </summary>
        public void LoadDirectives(string distPath)
        {
            foreach (var d in new PublishingDirectivesManager(distPath).FileList())
            {
                // Every occurrence of distPath is removed, then the text from the last dot on is
                // cut: "C:\dist\" with "C:\dist\sales.xml" gives "sales". A name without a dot
                // makes LastIndexOf return -1, and Substring then throws.
                string strName = d.Replace(distPath,"");
                strName = strName.Substring(0,strName.LastIndexOf("."));
                this.DistDirectives.Add(new DistMeta(strName, d));
            }
          
           
        }
    }


}
