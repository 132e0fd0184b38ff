/*
 * Builds link and task launcher elements either from the lines of the link menu file or from a
 * JSON array in a given file. The constructor passes each line to Parse. JSON entries are
 * deserialized with an ElementSerializer built for LinkElement as the serialization binder. Both
 * loaders number elements in read order and drop any that ended as ElementType.Exception. On any
 * error they log it and return an empty list.
 */
using log4net;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Sage.Erp100.Launcher.Data.Interfaces;

namespace Sage.Erp100.Launcher.Data.Elements
{
    public sealed class LinkElement : BaseElement
    {
        /// <summary>
        /// Expects exactly four fields: image id, description, type tag and command. A tag matching
        /// ElementTag.Link in any case makes a Link; anything else makes a Task. A task keeps the
        /// raw fourth field as its Id. A link's Id is the command with filler characters trimmed,
        /// turned into a GUID by StringToGuid and written as 32 hex digits without dashes ("N"
        /// format).
        /// </summary>
        protected override void LoadValues(string[] values)
        {
            if (values == null || values.Length != 4)
            {
                throw new ArgumentOutOfRangeException("values");
            }
            ElementType = values[2].Equals(ElementTag.Link, StringComparison.OrdinalIgnoreCase) ? ElementType.Link : ElementType.Task;
            ImageId = values[0];
            Description = values[1];
            TaskCommand = values[3].TrimStart(ElementTag.FillerChars);
            Id = ElementType == ElementType.Task ? values[3] : StringToGuid(TaskCommand).ToString("N");
            Enabled = true;
        }

        public LinkElement()
        {
        }

        public LinkElement(String value, ILog logger = null)
        {
            Parse(value, logger);
        }
        /// <summary>
        /// A null or empty name is thrown and then caught below, so it is logged and gives an empty
        /// list. A missing file gives an empty list without logging. Every deserialized entry is
        /// marked user-defined.
        /// </summary>
        public static IList<ILauncherElement> LoadElementsFrom(String fileName, ILog logger = null)
        {
            var elements = new List<ILauncherElement>();
            var order = 0;
            try
            {
                if (String.IsNullOrEmpty(fileName))
                {
                    throw new ArgumentNullException("fileName");
                }
                if (!File.Exists(fileName))
                {
                    return elements;
                }
                using (var reader = new StreamReader(new FileStream(fileName, FileMode.Open, FileAccess.Read)))
                {
                    var converter = new ElementSerializer(typeof(LinkElement));
                    var context = reader.ReadToEnd();
                    var settings = new JsonSerializerSettings
                    {
                        TypeNameHandling = TypeNameHandling.Auto,
                        SerializationBinder = converter
                    };
                    var links = Newtonsoft.Json.JsonConvert.DeserializeObject<List<LinkElement>>(context, settings);
                    foreach (var link in links)
                    {
                        link.NaturalOrder = order++;
                        link.IsUserDefined = true;
                        elements.Add(link);
                    }
                }
                elements.RemoveAll(element => element.ElementType == ElementType.Exception);
            }
            catch (Exception ex)
            {
                if (logger != null)
                {
                    logger.Error(String.Format("Exception in LoadElementsFrom({0})", fileName), ex);
                }
                // Clearing drops entries already added, so a failure part-way returns nothing
                // rather than a partial list.
                elements.Clear();
            }
            return elements;
        }

        public static IList<ILauncherElement> LoadElements(ILog logger = null)
        {
            var elements = new List<ILauncherElement>();
            int index = 0;
            try
            {
                // The lambda captures index, so NaturalOrder counts every line, including lines
                // later removed as exceptions; the numbering can therefore have gaps, such as 0,
                // 2, 3.
                elements.AddRange(BaseElement.LoadElementFile(MenuFile.Link, logger).Select(line => new LinkElement(line, logger) { NaturalOrder = index++ }));
                elements.RemoveAll(element => element.ElementType == ElementType.Exception);
            }
            catch (Exception ex)
            {
                if (logger != null)
                {
                    logger.Error(String.Format("Exception in LoadElements({0})", MenuFile.Link), ex);
                }
                elements.Clear();
            }
            return elements;
        }
    }
}
