using System;
using System.ComponentModel;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace Sage.Exchange
{
    /// <summary>
    /// Defines the configuration that is required for a Gateway terminal.
    /// </summary>
    [Serializable()]
    [XmlType(TypeName="GatewayTerminalConfiguration")]
    public class GatewayTerminalConfiguration : INotifyPropertyChanged
    {

        /// <summary>
        /// The <B>TerminalNumber</B> property defines the terminal number that the Gateway is running on.
        /// </summary>
[System.Xml.Serialization.XmlIgnoreAttribute()]
public string TerminalNumber {
            get {
                return this.__TerminalNumber;
            }
            set {
                // The event is raised on every assignment, even when the value is unchanged.
                this.__TerminalNumber = value;
                this.RaisePropertyChanged("TerminalNumber");

            }
        }
        /// <summary>
        /// The <B>FrontEndId</B> property defines the unique identifier of the front end registered to use this configuration.
        /// 
        /// </summary>
        /// <example>1003</example>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public int FrontEndId {
            get {
                return this.__FrontEndId;
            }
            set {
                this.__FrontEndId = value;
                // Any assignment marks the id as specified, including an assignment of 0.
                this.__FrontEndIdSpecified = true;
                this.RaisePropertyChanged("FrontEndId");

            }
        }

        /// <summary>
        /// The <B>Settings</B> property defines custom settings specific to the implementation of the gateway.
        /// 
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string Settings {
            get {
                return this.__Settings;
            }
            set {
                // The event is raised on every assignment, even when the value is unchanged.
                this.__Settings = value;
                this.RaisePropertyChanged("Settings");

            }
        }

        /// <summary>
        /// The <B>TerminalNumber</B> property defines the terminal number that the Gateway is running on.
        ///            
/// </summary>
[System.Xml.Serialization.XmlElementAttribute(ElementName="TerminalNumber", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
public string __TerminalNumber;

/// <summary>
        /// The <B>FrontEndId</B> property defines the unique identifier of the front end registered to use this configuration.
        /// 
        /// </summary>
        /// <example>1003</example>
[System.Xml.Serialization.XmlElementAttribute(ElementName="FrontEndId", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="int")]
public int __FrontEndId;

/// <summary>
/// The setter of FrontEndId always sets this flag to true and nothing shown ever clears it, so the
/// flag stays true for every instance.
/// </summary>
[System.Xml.Serialization.XmlIgnoreAttribute()]
public bool __FrontEndIdSpecified;

/// <summary>
        /// The <B>Settings</B> property defines custom settings specific to the implementation of the gateway.
        /// 
        /// </summary>
[System.Xml.Serialization.XmlElementAttribute(ElementName="Settings", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
public string __Settings;

/// <summary>
/// FrontEndId starts out marked as specified, so a new instance reports the field as present before
/// any value is assigned, and its value is then 0.
/// </summary>
public GatewayTerminalConfiguration() {
            this.__FrontEndIdSpecified = true;
        }

/// <summary>
/// Listeners are excluded from binary serialization, so subscribers are not carried along with a
/// serialized instance. XmlSerializer does not write events at all.
/// </summary>
[field: NonSerialized]
public event PropertyChangedEventHandler PropertyChanged;

/// <summary>
/// With no subscribers the event is null and this does nothing. The notification fires after the
/// field is written, so handlers already see the new value.
/// </summary>
private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// This type is used to send the contents of the display to the application, along with the response code of the operation.
    /// 
    /// </summary>
    [Serializable()]
    [XmlType(TypeName="TerminalItemListDisplayResponseType")]
    public class TerminalItemListDisplayResponseType : INotifyPropertyChanged
    {

        /// <summary>
        /// The <B>Response</B> element defines the current status of the current request on the Gateway.  If the operation was not successful, the Status element will indicate an action to perform.
        /// 
        /// 
        /// </summary>
[System.Xml.Serialization.XmlIgnoreAttribute()]
public ResponseType Response {
            get {
                // The getter creates a ResponseType on first read, so callers never receive null.
                // Reading the property also fills __Response, which means that serializing after a
                // read always writes a Response element.
                if ((this.__Response==null)) {
                    this.__Response = new ResponseType();
                }
                return this.__Response;

            }
            // Unlike the other setters, this one raises no PropertyChanged, so listeners are not
            // told when the Response object is replaced. Assigning null here only defers creation
            // of a new object until the next read.
            set {
                this.__Response = value;
            }
        }



/// <summary>
        /// The <B>Response</B> element defines the current status of the current request on the Gateway.  If the operation was not successful, the Status element will indicate an action to perform.
        /// 
        /// 
        /// </summary>
[System.Xml.Serialization.XmlElementAttribute(Type=typeof(ResponseType), ElementName="Response", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
public ResponseType __Response;


/// <summary>
/// Listeners are excluded from binary serialization, so subscribers are not carried along with a
/// serialized instance.
/// </summary>
[field: NonSerialized]
public event PropertyChangedEventHandler PropertyChanged;

/// <summary>
/// With no subscribers the event is null and this does nothing.
/// </summary>
private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// This type is used to send the captured signature image to the application, along with the response code of the operation.

    /// 
    /// </summary>
    [Serializable()]
    [XmlType(TypeName="HealthcareSignatureResponseType")]
    public class HealthcareSignatureResponseType : INotifyPropertyChanged
    {

        /// <summary>
        /// The <B>Response</B> element defines the current status of the current request on the Gateway.  If the operation was not successful, the Status element will indicate an action to perform.
        /// 
        /// 
        /// </summary>
[System.Xml.Serialization.XmlIgnoreAttribute()]
public ResponseType Response {
            get {
                // The getter creates a ResponseType on first read, so callers never receive null.
                // Reading the property also fills __Response, which means that serializing after a
                // read always writes a Response element.
                if ((this.__Response==null)) {
                    this.__Response = new ResponseType();
                }
                return this.__Response;

            }
            // Unlike the other setters, this one raises no PropertyChanged, so listeners are not
            // told when the Response object is replaced. Assigning null here only defers creation
            // of a new object until the next read.
            set {
                this.__Response = value;
            }
        }

        /// <summary>
        /// The <B>ImageData</B> element contains the image data containing the captured signature.
        /// 
        /// The Image will be contained in a byte array and Base-64 encoded.

        /// </summary>
        /// <schema-kind>type</schema-kind>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public string ImageData {
            get {
                return this.__ImageData;
            }
            set {
                // The value is stored exactly as given, with no check that it is valid Base-64.
                this.__ImageData = value;
                this.RaisePropertyChanged("ImageData");

            }
        }

/// <summary>
        /// The <B>Response</B> element defines the current status of the current request on the Gateway.  If the operation was not successful, the Status element will indicate an action to perform.
        /// 
        /// 
        /// </summary>
[System.Xml.Serialization.XmlElementAttribute(Type=typeof(ResponseType), ElementName="Response", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified)]
public ResponseType __Response;

/// <summary>
        /// The <B>ImageData</B> element contains the image data containing the captured signature.
        /// 
        /// The Image will be contained in a byte array and Base-64 encoded.
        /// 
/// </summary>
        /// <schema-kind>type</schema-kind>
[System.Xml.Serialization.XmlElementAttribute(ElementName="ImageData", IsNullable=false, Form=System.Xml.Schema.XmlSchemaForm.Qualified, DataType="string")]
public string __ImageData;


/// <summary>
/// Listeners are excluded from binary serialization, so subscribers are not carried along with a
/// serialized instance.
/// </summary>
[field: NonSerialized]
public event PropertyChangedEventHandler PropertyChanged;

/// <summary>
/// With no subscribers the event is null and this does nothing.
/// </summary>
private void RaisePropertyChanged(string propertyName) {
            if ((this.PropertyChanged != null)) {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
