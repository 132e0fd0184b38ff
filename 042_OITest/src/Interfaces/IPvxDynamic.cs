using System;
using System.Linq;

namespace OITest.Interfaces
{
    /// <summary>
    /// Defines an interface to a dynamic COM object, which is assumed as a disposable object
    /// which inherits from System.Dynamic.DynamicObject 
    /// </summary>
    public interface IPvxDynamic
    {
        /// <summary>
        /// Gets the inner instance of the dynamic object
        /// </summary>
        /// <returns>COM/other object</returns>
        object GetObject();

        /// <summary>
        /// Invoke a method with the ability to pass parametes by reference
        /// </summary>
        /// <param name="methodName">Method name to invoke</param>
        /// <param name="parameters">Method's parameters</param>
        /// <returns>Object which represents the return value of the method</returns>
        object InvokeMethodByRef(string methodName, object[] parameters);
        
        /// <summary>
        /// Get or set a property using its name
        /// </summary>
        /// <param name="propertyName">Name of the property to get or set</param>
        /// <returns>Return an object that represent the property</returns>
        object this[string propertyName] { get; set; }        
    }    
}
