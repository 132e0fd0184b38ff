/*
 * Adapts a loaded plugin object to IManagedProduct3 by calling its members through reflection by
 * name, so the object is never cast to an interface type. The constructor reads the property
 * getters once and caches the results in auto-properties, and later reads come from that cache.
 * The four action methods instead invoke the plugin's method on each call and turn any exception
 * into a returned string. The instance and type stored at construction are the shared state that
 * both paths use.
 */
using NLog;
using System;
using System.Reflection;

namespace PelvaNia.AT_AU.Util
{
    internal class ManagedProduct : IManagedProduct3
    {
        private static readonly Logger logger = LogManager.GetCurrentClassLogger();
        /// <summary>
        /// Plugin object and its type, kept so the action methods can invoke members by name after
        /// construction.
        /// </summary>
        private readonly object instance;
        private readonly Type type;

        public ManagedProduct(object instance, Type type)
        {
            try
            {
                this.instance = instance;
                this.type = type;

                // Each getter is looked up by its compiled name. If one is missing, GetMethod
                // gives null and Invoke throws; the outer catch logs it, and every property after
                // that point keeps its default. The unboxing casts such as (long) and (bool) also
                // throw if a getter returns null.
                ProductId = (string)type.GetMethod("get_ProductId").Invoke(instance, null);
                ProductLineName = (string)type.GetMethod("get_ProductLineName").Invoke(instance, null);
                VersionId = (string)type.GetMethod("get_VersionId").Invoke(instance, null);
                SerialNumber = (string)type.GetMethod("get_SerialNumber").Invoke(instance, null);
                ClientId = (string)type.GetMethod("get_ClientId").Invoke(instance, null);
                Locale = (string)type.GetMethod("get_Locale").Invoke(instance, null);
                DisplayName = (string)type.GetMethod("get_DisplayName").Invoke(instance, null);
                ExpiryGap = (long)type.GetMethod("get_ExpiryGap").Invoke(instance, null);
                IsNotifyOnly = (bool)type.GetMethod("get_IsNotifyOnly").Invoke(instance, null);
                IsInstalled = (bool)type.GetMethod("get_IsInstalled").Invoke(instance, null);
                Executables = (string[])type.GetMethod("get_Executables").Invoke(instance, null);
                // Attributes is optional: when the plugin type has no such getter, Attributes
                // stays null and reading continues with the subscription members.
                MethodInfo getAttributes = type.GetMethod("get_Attributes");
                if (getAttributes != null)
                {
                    // This inner catch keeps an attribute failure from aborting the subscription
                    // reads below.
                    try
                    {
                        //cant deal with generics, case AU-1285
                        object[] attrs = (object[])getAttributes.Invoke(instance, null);
                        // Elements are rebuilt as this assembly's Attribute by reading Key and
                        // Value by name, and an element lacking either getter is skipped. Example:
                        // three elements where the second has no get_Value give an array of length
                        // 2.
                        var tempattrs = new Attribute[0];
                        if (attrs != null)
                        {
                            //try and make our own copy!
                            foreach (object attr in attrs)
                            {
                                MethodInfo getKey = attr.GetType().GetMethod("get_Key");
                                MethodInfo getValue = attr.GetType().GetMethod("get_Value");
                                if (getKey != null && getValue != null)
                                {
                                    var myattr = new Attribute();
                                    myattr.Key = (string)getKey.Invoke(attr, null);
                                    myattr.Value = (string)getValue.Invoke(attr, null);
                                    int len = tempattrs.GetLength(0);
                                    // The array grows by one for each kept element, so n kept
                                    // elements cost n resizes.
                                    Array.Resize(ref tempattrs, len + 1);
                                    tempattrs[len] = myattr;
                                }
                            }
                            Attributes = tempattrs;
                        }
                        else
                        {
                            Attributes = null;
                        }
                    }
                    catch (Exception e)
                    {
                        Attributes = null;
                        //most have not been informed about this newer call so dont bothe tyring to show an error 
                        MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
                    }
                }
                // added and null checked cause version 8 and lower didnt have this method
                MethodInfo isSubscription = type.GetMethod("get_IsSubscription");
                if (isSubscription != null)
                {
                    // When get_IsSubscription exists, the other two getters are required too. A
                    // missing one throws into the outer catch: IsSubscription is already set, but
                    // the properties after it stay at their defaults.
                    IsSubscription = (bool)isSubscription.Invoke(instance, null);
                    InvoiceSearchParms = (string)type.GetMethod("get_InvoiceSearchParms").Invoke(instance, null);
                    CurrentSubscriptionExpriy = (DateTime)type.GetMethod("get_CurrentSubscriptionExpriy").Invoke(instance, null);
                }
            }
            catch (Exception e)
            {
                // Failures are only logged, so the object is still constructed with whatever was
                // read before the exception.
                MyOutput.LogException(e, ReflectionUtil.get_current_method_name());
            }
        }

        public string ProductId { set; get; }
        public string ProductLineName { set; get; }
        public string VersionId { set; get; }
        public string SerialNumber { set; get; }
        public string ClientId { set; get; }
        public string Locale { set; get; }
        public string DisplayName { set; get; }
        public long ExpiryGap { set; get; }
        public bool IsNotifyOnly { set; get; }
        public bool IsInstalled { set; get; }
        public bool IsSubscription { set; get; }
        public string InvoiceSearchParms { set; get; }
        public DateTime CurrentSubscriptionExpriy { set; get; }
        public string[] Executables { get; set; }
        public Attribute[] Attributes { get; set; }
        /// <summary>
        /// The method is looked up by name on every call. A missing method surfaces as the
        /// NullReferenceException message after the Error prefix rather than as a thrown exception.
        /// </summary>
        public string CloseProduct()
        {
            try
            {
                return (string)type.GetMethod("CloseProduct").Invoke(instance, null);
            }
            catch (Exception e)
            {
                return "Error" + e.Message;
            }
        }
        public string PreInstallActions()
        {
            try
            {
                return (string)type.GetMethod("PreInstallActions").Invoke(instance, null);
            }
            catch (Exception e)
            {
                return "Error" + e.Message;
            }
        }
        public string PostInstallActions()
        {
            try
            {
                return (string)type.GetMethod("PostInstallActions").Invoke(instance, null);
            }
            catch (Exception e)
            {
                return "Error" + e.Message;
            }
        }
        public string ProcessSubscription(DateTime expirydate)
        {
            try
            {
                // expirydate is passed as the single argument. A plugin method with a different
                // signature makes Invoke throw, and that is returned as an Error string.
                var ret = (string)type.GetMethod("ProcessSubscription").Invoke(instance, new object[] { expirydate });
                return ret;
            }
            catch (Exception e)
            {
                return "Error" + e.Message;
            }
        }
    }
}
