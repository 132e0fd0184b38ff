/*
 * Loads the recent-items list saved as JSON in the user folder. Each item is read as a
 * FavoriteElement, marked user-defined and locked against modification. A missing file gives an
 * empty list, and any read or parse error is logged and also gives an empty list.
 */
using System;
using System.Collections.Generic;
using System.IO;
using log4net;
using Newtonsoft.Json;
using Newtonsoft.Json.Serialization;
using Sage.Erp100.Common;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.Data;
namespace Sage.Erp100.Launcher.Data.Elements {
    public class RecentElement : FavoriteElement {
        public static IList<ILauncherElement> LoadElements(ILog logger = null) {
            var list = new List<ILauncherElement>();
            try {
                var path = Path.Combine(PathingUtils.User, MenuFile.Recent);
                if (!String.IsNullOrEmpty(path) && File.Exists(path)) {
                    using (var reader = new StreamReader(path)) {
                        // ElementSerializer makes any type name in the JSON resolve to
                        // FavoriteElement, so items saved under another element type still load as
                        // favorites.
                        var data = JsonConvert.DeserializeObject<List<FavoriteElement>>(reader.ReadToEnd(), new JsonSerializerSettings {
                            TypeNameHandling = TypeNameHandling.Auto,
                            SerializationBinder = new ElementSerializer(typeof(FavoriteElement))
                        });
                        // CanModify and IsUserDefined are read from the JSON too, so they are set
                        // afterwards to override whatever the file held.
                        foreach (var element in data) {
                            element.IsUserDefined = true;
                            element.CanModify = false;
                        }
                        list.AddRange(data);
                    }
                }
            } catch (Exception ex) {
                if (logger != null) {
                    logger.Error(String.Format("Exception in LoadElements({0})", MenuFile.Recent), ex);
                }
                list.Clear();
            }
            return list;
        }
    }
}
