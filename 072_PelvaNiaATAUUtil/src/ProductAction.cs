/*
 * Keeps a per-product download action list in a BindingList and persists it as XML in app storage.
 * The constructor loads the file and sets every entry's KeyExists flag to its argument.
 * GetProductAction and AddProductAction set the flag back to true for each key they match, and
 * StoreMe deletes unflagged entries before writing. Constructing with false, touching each product
 * currently present and then calling StoreMe therefore prunes products that were not seen. Key
 * matching is case-insensitive throughout.
 */
using System;
using System.ComponentModel;
using System.Xml.Serialization;
using NLog;

namespace PelvaNia.AT_AU.Util
{
    public class ProductActions
    {
        private static readonly Logger logger = LogManager.GetCurrentClassLogger();
        /// <summary>
        /// ReadMe replaces this field with a new list instance, so references taken before it runs
        /// keep pointing at the old list.
        /// </summary>
        public BindingList<ProductAction> BindListProductAction = new BindingList<ProductAction>();
        //http://stackoverflow.com/questions/27123324/how-to-test-the-existence-and-get-the-index-of-the-element-in-the-bindinglist
        private const string FILENAME = @"ProductActions.xml";

        public ProductActions(bool keyExist = true)
        {
            // ReadMe runs first so that the flag is applied to the loaded entries. With no file
            // the list is empty and the loop does nothing.
            ReadMe();
            int i = 0;
            while (i < BindListProductAction.Count)
            {
                BindListProductAction[i++].KeyExists = keyExist;
            }
        }
        /// <summary>
        ///  get the action flag from the productlineid
        /// </summary>
        /// <param name="key"></param>
        /// <returns></returns>
        public SAU_Download.dnActions GetProductAction(string key)
        {
            for (int i = 0; i < BindListProductAction.Count; i++)
            {
                // Keys are compared lower-cased, so 'ABC' matches 'abc'. A null key argument
                // throws.
                if (BindListProductAction[i].Key.ToLower() == key.ToLower())
                {
                    BindListProductAction[i].KeyExists = true;
                    return BindListProductAction[i].Action;
                }
            }
            // Unknown keys fall back to GlobalOverride, the same default that a new ProductAction
            // gets.
            return SAU_Download.dnActions.GlobalOverride;
        }

        /// <summary>
        /// add a productline with its download action
        /// </summary>
        /// <param name="key"></param>
        /// <param name="action"></param>
        /// <returns></returns>
        public bool AddProductAction(string key, SAU_Download.dnActions action,string name)
        {
            for (int i = 0; i < BindListProductAction.Count; i++)
            {
                if (BindListProductAction[i].Key.ToLower() == key.ToLower())
                {
                    BindListProductAction[i].KeyExists = true;
                    // An existing key is left unchanged: its action and name are not updated, and
                    // false reports that nothing was added.
                    return false;
                }
            }
            BindListProductAction.Add(new ProductAction(key, action,name));
            return true;
        }
        public bool StoreMe()
        {
            MyOutput.LogBegin(ReflectionUtil.get_current_method_name());
            System.IO.StreamWriter fs = null;
            bool ret = false;
            try
            {
                //Remove non-existent products
                for (int i = 0; i < BindListProductAction.Count;)
                {
                    // The index advances only when nothing is removed, because RemoveAt shifts the
                    // next entry into slot i.
                    if (!BindListProductAction[i].KeyExists)
                        BindListProductAction.RemoveAt(i);
                    else
                        i++;
                }
                string appSpecificStoragePath = SAU_Environment.GetAppStoragePath(FILENAME);
                var listSerializer = new XmlSerializer(typeof(BindingList<ProductAction>));
                // Passing false overwrites the file, so the XML holds exactly the pruned list.
                fs = new System.IO.StreamWriter(appSpecificStoragePath, false);
                listSerializer.Serialize(fs, BindListProductAction);
                ret = true;
            }
            catch (Exception e)
            {
                // Any failure, including a path or serializer error, leaves ret false. The finally
                // block still closes the writer if it was opened.
                MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
            }
            finally
            {
                if (fs != null)
                    fs.Close();
            }
            MyOutput.LogEnd(ReflectionUtil.get_current_method_name(), string.Format("saved = {0}", ret));

            return ret;
        }
        public bool ReadMe()
        {
            System.IO.StreamReader fs = null;
            bool ret = false;
            try
            {
                string appSpecificStoragePath = SAU_Environment.GetAppStoragePath(FILENAME);
                // A missing file is only logged as a warning and returns false, leaving the
                // current list untouched.
                if (System.IO.File.Exists(appSpecificStoragePath))
                {
                    var listSerializer = new XmlSerializer(typeof(BindingList<ProductAction>));
                    fs = new System.IO.StreamReader(appSpecificStoragePath);
                    var list = listSerializer.Deserialize(fs);
                    BindListProductAction = (BindingList<ProductAction>)list;
                    ret = true;
                }
                else
                    logger.Warn("ReadMe - ProductActions: {0} not found.", appSpecificStoragePath);
            }
            catch (Exception e)
            {
                MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
            }
            finally
            {
                if (fs != null)
                    fs.Close();
            }
            return ret;
        }
    }

    /// <summary>
    /// XmlSerializer builds loaded entries through the parameterless constructor, so a loaded entry
    /// starts with KeyExists true until ProductActions overrides it.
    /// </summary>
    [Serializable]
    public class ProductAction
    {
        public string Key;
        public SAU_Download.dnActions Action;
        /// <summary>
        /// XmlIgnore keeps KeyExists and NotifyOnly out of the file, so they exist only at runtime.
        /// </summary>
        [XmlIgnore]
        public bool KeyExists;
        [XmlIgnore]
        public int NotifyOnly { get; set; }

        public ProductAction()
        {
            Key = DisplayName = string.Empty;
            Action = SAU_Download.dnActions.GlobalOverride;
            KeyExists = true;
        }
        public ProductAction(string key, SAU_Download.dnActions action, string name)
        {
            Key = key;
            DisplayName = name;
            Action = action;
            KeyExists = true;
        }
        public ProductAction(string key, string name)
        {
            Key = key;
            DisplayName = name;
            Action = SAU_Download.dnActions.GlobalOverride;
            KeyExists = true;
        }
        /// <summary>
        /// Integer view of Action. The setter casts any int to the enum without checking that it is
        /// a defined value.
        /// </summary>
        public int DownloadActions
        {
            get { return (int)Action; }
            set { Action = (SAU_Download.dnActions)value; }
        }
        public string DisplayName { get; set; }
    }
}
