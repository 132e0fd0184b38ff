/*
 * Maintains the per-product override records in a BindingList persisted as XML in app storage. The
 * constructor reads the file, then sets every record's keyexists flag to its argument.
 * AddProductOverride and UpdateProductOverride set the flag back to true for the keys they touch.
 * Through RemoveOutOfDateOverrides, StoreMe drops records that are still unflagged and clears
 * override codes whose date prefix has passed. A read that clears any code immediately writes the
 * file back through StoreMe. Keys are matched case-insensitively.
 */
using System;
using System.ComponentModel;
using System.Xml.Serialization;
using NLog;

namespace PelvaNia.AT_AU.Util
{
    public class ProductOverrides
    {
        private static readonly Logger logger = LogManager.GetCurrentClassLogger();
        public BindingList<ProductOverride> BindListProductOverride = new BindingList<ProductOverride>();
        //http://stackoverflow.com/questions/27123324/how-to-test-the-existence-and-get-the-index-of-the-element-in-the-bindinglist

        private const string FILENAME = @"ProductOverrides.xml";

        /// <summary>
        /// ReadMe runs before the flags are set, so every loaded record still has keyexists true
        /// during ReadMe's cleanup. That cleanup therefore only clears expired codes and removes no
        /// records.
        /// </summary>
        public ProductOverrides(bool keyExist = true)
        {
            ReadMe();
            int i = 0;
            while (i < BindListProductOverride.Count)
            {
                BindListProductOverride[i++].keyexists = keyExist;
            }
        }

        /// <summary>
        /// Updates the mpi object with the overrideCode if exisits
        /// </summary>
        /// <param name="mpi"></param>
        public void GetProductOverrides(ref ManagedProductInfo mpi)
        {
            // Copies the override code and both notification dates onto mpi when a record matches
            // its ProductId. This lookup does not mark the record as existing.
            for (int i = 0; i < BindListProductOverride.Count; i++)
            {
                if (BindListProductOverride[i].Key.ToLower() == mpi.ProductId.ToLower())
                {
                    mpi.OverrideCode = BindListProductOverride[i].OverrideCode;
                    mpi.LastNotifyInvoiceDate = BindListProductOverride[i].LastInvoiceNotfiedDate;
                    mpi.LastNotifyUpdateAvailDate = BindListProductOverride[i].LastUpdateAvailNotifedDate;
                    return;
                }
            }
            // With no match, mpi gets an empty code and the fixed early notification dates, the
            // same values a new ProductOverride starts with.
            mpi.OverrideCode = string.Empty;
            mpi.LastNotifyUpdateAvailDate = mpi.LastNotifyInvoiceDate = new DateTime(1900, 1, 1, 0, 0, 0);
        }

        /// <summary>
        ///  get the action flag from the productlineid
        /// </summary>
        /// <param name="key"></param>
        /// <returns></returns>
        public string GetProductOverride(string key)
        {
            for (int i = 0; i < BindListProductOverride.Count; i++)
            {
                if (BindListProductOverride[i].Key.ToLower() == key.ToLower())
                {
                    return BindListProductOverride[i].OverrideCode;
                }
            }
            // Unknown keys give an empty code. As with GetProductOverrides, the record's keyexists
            // flag is not touched.
            return string.Empty;
        }

        /// <summary>
        /// add a product to the override list
        /// </summary>
        /// <param name="key"></param>
        /// <param name="overridecode"></param>
        /// <returns></returns>
        public bool AddProductOverride(string key, string overridecode, string productlinename, ManagedProductInfo.MnSState expirystatus, DateTime expriydate, string linkbuscare, string linkchat, string linkinvoice)
        {
            // newitem is used only for comparison and copying; the record added below is a
            // separate instance.
            var newitem = new ProductOverride(key, overridecode, productlinename, expirystatus, expriydate, linkbuscare, linkchat, linkinvoice);
            for (int i = 0; i < BindListProductOverride.Count; i++)
            {
                if (BindListProductOverride[i].Key.ToLower() == key.ToLower())
                {
                    // record exists so update it
                    if (BindListProductOverride[i] != newitem)
                        BindListProductOverride[i].Copy(newitem);
                    // When the stored record differs, Copy also takes newitem's notification
                    // dates, which its constructor set to the fixed early date, so a changed
                    // record loses its last-notified dates. Returning false means the key was
                    // already present.
                    BindListProductOverride[i].keyexists = true;
                    return false;
                }
            }
            BindListProductOverride.Add(new ProductOverride(key, overridecode, productlinename, expirystatus, expriydate, linkbuscare, linkchat, linkinvoice));
            return true;
        }
        public bool UpdateProductOverride(string key, ManagedProductInfo.MnSState expirystatus, string linkbuscare, DateTime expirydate, string linkchat, string linkinvoice, DateTime lastinvoicenotfydate, DateTime lastupdatenotifydate)
        {
            for (int i = 0; i < BindListProductOverride.Count; i++)
            {
                if (BindListProductOverride[i].Key.ToLower() == key.ToLower())
                {
                    // Overwrites status, links, date and both notification dates but never the
                    // override code. It then saves at once, so each match runs StoreMe and its
                    // cleanup.
                    BindListProductOverride[i].ExpiryStatus = expirystatus;
                    BindListProductOverride[i].linkBusCare = linkbuscare;
                    BindListProductOverride[i].linkChat = linkchat;
                    BindListProductOverride[i].linkInvoice = linkinvoice;
                    BindListProductOverride[i].ExpiryDate = BindingProduct.PopulateExpiryDate(expirystatus, expirydate);
                    BindListProductOverride[i].keyexists = true;
                    BindListProductOverride[i].LastInvoiceNotfiedDate = lastinvoicenotfydate;
                    BindListProductOverride[i].LastUpdateAvailNotifedDate = lastupdatenotifydate;
                    StoreMe();
                    return true;
                }
            }
            return true;
        }
        /// <summary>
        /// scan the override codes and see if they are in date, if not remove them
        /// </summary>
        /// <returns></returns>
        public bool ProductOverrideCodesOK() // any expired codes?
        {
            bool retVal = true;
            for (int i = 0; i < BindListProductOverride.Count; i++)
            {
                // is the overridecode set and the status "Expired"
                if (!string.IsNullOrEmpty(BindListProductOverride[i].OverrideCode) && (BindListProductOverride[i].ExpiryStatus == ManagedProductInfo.MnSState.Expired))
                {
                    // The code is cleared in memory only and nothing is saved until StoreMe runs.
                    // Example: of two records, one marked Expired with a code gives false and ends
                    // with an empty code.
                    retVal = false;
                    BindListProductOverride[i].OverrideCode = string.Empty;
                }
            }
            return retVal;
        }
        public bool StoreMe()
        {
            MyOutput.LogBegin(ReflectionUtil.get_current_method_name());
            System.IO.StreamWriter fs = null;
            bool ret = false;
            try
            {
                // Clean up adn then store
                RemoveOutOfDateOverrides();
                // The cleanup runs inside the try, so records are pruned from memory even if the
                // write that follows fails.
                string appSpecificStoragePath = SAU_Environment.GetAppStoragePath(FILENAME);
                var listSerializer = new XmlSerializer(typeof(BindingList<ProductOverride>));
                // Passing false overwrites the existing file.
                fs = new System.IO.StreamWriter(appSpecificStoragePath, false);
                listSerializer.Serialize(fs, BindListProductOverride);
                ret = true;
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
                // Without a file the list stays as it was and false is returned. The finally block
                // still runs the cleanup.
                if (System.IO.File.Exists(appSpecificStoragePath))
                {
                    var listSerializer = new XmlSerializer(typeof(BindingList<ProductOverride>));
                    fs = new System.IO.StreamReader(appSpecificStoragePath);
                    var list = listSerializer.Deserialize(fs);
                    BindListProductOverride = (BindingList<ProductOverride>)list;
                    ret = true;
                }
                else
                    logger.Warn("ReadMe - ProductOverrides: {0} not found.", appSpecificStoragePath);
            }
            catch (Exception e)
            {
                MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
            }
            finally
            {
                if (fs != null)
                    fs.Close();
                // This runs on every path, including after a failed read. If the cleanup cleared
                // any code, StoreMe writes the file, and its own cleanup pass then has nothing
                // more to change.
                if (RemoveOutOfDateOverrides())
                    StoreMe();
            }
            return ret;
        }
        // remove any key that does not exist and/or non-valid not yet expired overridecode
        private bool RemoveOutOfDateOverrides()
        {
            // Returns true only when a code was cleared. Removing records alone leaves it false,
            // so ReadMe does not save just for removals.
            bool retVal = false;
            for (int i = 0; i < BindListProductOverride.Count;)
            {
                // remove the key/product if it no longer exists on this system
                if (!BindListProductOverride[i].keyexists)
                    BindListProductOverride.RemoveAt(i);
                else
                {
                    // update code - now remember the the date, just the notfication flag to be removed at next notification time
                    string overridecode = BindListProductOverride[i].OverrideCode;
                    if (!string.IsNullOrEmpty(overridecode))
                    {
                        // A code without '=', or with '=' first, is left as it is. The prefix is
                        // read in the current culture; a prefix that is not a date is left as it is.
                        int year = overridecode.IndexOf("=");
                        DateTime codeDate;
                        // year holds the index of the first '='. Example: for 'P=Q' it is 1, and
                        // Substring(0, 1) passes 'P' to TryParse. The code is cleared only when
                        // the parsed date is earlier than DateTime.Now.
                        if ((year > 0) && DateTime.TryParse(overridecode.Substring(0, year), out codeDate) && (codeDate < DateTime.Now))
                        {
                            BindListProductOverride[i].OverrideCode = string.Empty;
                            retVal = true;
                        }
                    }
                    // The index advances only for kept records, because RemoveAt shifts the next
                    // record into slot i.
                    i++;
                }
            }
            return retVal;
        }
    }
}
