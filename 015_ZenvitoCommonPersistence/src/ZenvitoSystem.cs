/*
 * Describes one remote system: its name, address, ports, credentials and alarm settings are saved
 * as a data contract, and its live connection state is not saved. Most setters compare the old and
 * new values and raise PropertyChanged only on a real change. Derived flags such as IsDvrSystem,
 * IsTdSystem, IsConnected and IsUnreachable are announced when the value they depend on crosses
 * its boundary. The password is held as text in memory and written only through EncryptedPassword.
 * DataSource, DvrSystem and the Password fallback look up live connections through SystemFactory
 * on every call.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Xml.Serialization;
using System.Runtime.Serialization;

using Zenvito.Client.Sources;
using Zenvito.Common.Password;
using Zenvito.Common.Utility;
using Zenvito.Common.Utility.Context;

namespace Zenvito.Common.Persistence
{
    [DataContract(Name = "System", Namespace = "http://schemas.dallania.com/2007/07/Persistence")]
	public sealed class ZenvitoSystem : IZenvitoSystem, INotifyPropertyChanged, IExtensibleDataObject
	{
		[ DataMember( Name = "Name", Order = 0, IsRequired = false, EmitDefaultValue = false ) ]
		private string _name;

		[ DataMember( Name = "Description", Order = 1, IsRequired = false, EmitDefaultValue = false ) ]
		private string _description;
        
		[ DataMember( Name = "Category", Order = 2, IsRequired = false, EmitDefaultValue = false ) ]
		private string _cateogry;

		[ DataMember( Name = "Favorite", Order = 3, IsRequired = false, EmitDefaultValue = false ) ]
		private bool _favorite;

		[ DataMember( Name = "Autoconnect", Order = 4, IsRequired = false, EmitDefaultValue = false ) ]
		private bool _isAutoconnect;

		/// <summary>
		/// IsRequired is true, so stored data without IpAddress fails to deserialize instead of
		/// loading a system with no address.
		/// </summary>
		[ DataMember( Name = "IpAddress", Order = 5, IsRequired = true ) ]
		private string _ip;

		/// <summary>
		/// A port that is -1, or any value not above zero, means that service is absent; IsTdSystem
		/// and IsDvrSystem test for a value above zero.
		/// </summary>
		[ DataMember( Name = "TdPort", Order = 6, IsRequired = false, EmitDefaultValue = false ) ]
		private int _tdPort = -1;

		[ DataMember( Name = "DvrPort", Order = 7, IsRequired = false, EmitDefaultValue = false ) ]
		private int _dvrPort = -1;
        
        [ DataMember( Name = "SystemType", Order = 8, IsRequired = false, EmitDefaultValue = false) ]
        private SystemType _systemType;

		[ DataMember( Name = "Username", Order = 9, IsRequired = false, EmitDefaultValue = false ) ]
		private string _userName;
		/// <summary>
		/// This is not a data member itself; the EncryptedPassword property carries Order 10 and
		/// serializes it, filling the gap between Username and AlarmPopup.
		/// </summary>
		private string _password;

		[DataMember( Name = "AlarmPopup", Order = 11, IsRequired = false, EmitDefaultValue = false)]
		private bool _alarmPopup;

		[DataMember( Name = "BranchNumber", Order = 12, IsRequired = false, EmitDefaultValue = false)]
		private string _branchNumber;

        [ DataMember( Name = "AlarmEventIDs", Order = 13, IsRequired = false, EmitDefaultValue = false ) ]
        private Dictionary<string, List<string>> _alarmEvents;

        [ DataMember( Name = "UseWindowsAuth", Order = 14, IsRequired = false, EmitDefaultValue = false ) ]
        private bool _useWindowsAuth;

        [DataMember(Name = "AddedFieldValues", Order = 15, IsRequired = false, EmitDefaultValue = false)]
        private Dictionary<Guid, string> _addedFieldValues;

        [DataMember(Name = "ServerVersion", Order = 16, IsRequired = false, EmitDefaultValue = false)]
        private string _serverVersion;

		[ DataMember( Name = "LastConnected", Order = 17, IsRequired = false, EmitDefaultValue = false ) ]
		private string _lastConnected;

        [DataMember(Name = "Location", Order = 18, IsRequired = false, EmitDefaultValue = false)]
        private string _location;

        /// <summary>
        /// This is runtime state with no DataMember attribute, so it is never written to the stored
        /// data.
        /// </summary>
        private int             _connectionProgress;
		private ConnectionState _connectionState  = ConnectionState.Disconnected;
        private PropertyChangedEventHandler _propertyChanged;
        private ExtensionDataObject _extensionData;

        /// <summary>
        /// Calls the deserialization hook so a system built with new starts from the same defaults
        /// as one read from storage.
        /// </summary>
        public ZenvitoSystem()
        {
            OnDeserializingMethod( new StreamingContext() );
		}

		public ZenvitoSystem( string name, string ipAddress ) : this()
		{
			Name		= name;
			IpAddress	= ipAddress;
		}

        #region OnDeserializing
        [ OnDeserializing ]
        internal void OnDeserializingMethod( StreamingContext context )
        {
            // A data-contract deserializer skips constructors and field initializers, so the lock
            // object declared with an initializer below would be null on a loaded instance. This
            // check creates it before any state change tries to lock on it.
            if( this.ConnectionStateLock == null )
            {
                this.ConnectionStateLock = new object();
	        }
            this._connectionState = ConnectionState.Disconnected;
            // Stored AddedFieldValues overwrite this empty dictionary; when the element is absent,
            // the empty dictionary remains instead of null.
            this._addedFieldValues = new Dictionary< Guid, string >();
            this._serverVersion = string.Empty;
            this._cateogry = string.Empty;
        }
        #endregion OnDeserializing

        #region Properties

        public Dictionary<Guid, string> AddedFieldValues
        {
            get { return _addedFieldValues; }
            // Raises the event on every assignment, even when the same dictionary is assigned
            // again; changes made inside the dictionary raise nothing.
            set { _addedFieldValues = value; NotifyPropertyChanged( "AddedFieldValues" ); }
        }

        public string ServerVersion
        {
            get { return _serverVersion; }
            set {
                // string.Compare treats two nulls as equal and null as different from empty, so
                // setting an empty string over null still raises the event.
                if( string.Compare( _serverVersion, value ) != 0 ) {
                    _serverVersion = value;
                    NotifyPropertyChanged( "ServerVersion" );
                }
            }
        }

        public Dictionary< string, List< string > > AlarmEventIDs
        {
            get { return _alarmEvents; }
            set { _alarmEvents = value; }
        }

        public string BranchNumber
		{
			get { return _branchNumber; }
			set { _branchNumber = value; }
		}

		public SystemType SystemType
		{
		    get { return _systemType; }
            set { _systemType = value; }
		}

        /// <summary>
        /// The string shown in the connect dialog for when this system was last connected
        /// </summary>
        public string LastConnected
        {
            get { return _lastConnected; }
            set
            {
                if ( _lastConnected != value )
                {
                    _lastConnected = value;
                    NotifyPropertyChanged( "LastConnected" );
                }
            }
        }

        /// <summary>
        /// Physical location of the System.
        /// </summary>
        public string Location
        {
            get { return _location; }
            set
            {
                if ( _location != value )
                {
                    _location = value;
                    NotifyPropertyChanged( "Location" );
                }
            }            
        }

		public bool AutoConnect
		{
			get { return _isAutoconnect; }
			set
			{
				if( AutoConnect != value )
				{
				    _isAutoconnect = value;
					NotifyPropertyChanged( "AutoConnect" );					
				}
			}
		}

		public string Description
		{
			get { return _description; }
			set
			{
				if( string.Compare( Description, value ) != 0 )
				{
				    _description= value;
					NotifyPropertyChanged( "Description" );
				}
			}
		}

		public bool Favorite
		{
			get { return _favorite; }
			set
			{
				if( Favorite != value )
				{
				    _favorite = value;
					NotifyPropertyChanged( "Favorite" );
				}
			}
		}

		public string IpAddress
		{
			get { return _ip; }
			set
			{
				if( string.Compare( IpAddress, value ) != 0 )
				{
				    _ip = value;
					NotifyPropertyChanged( "IpAddress" );
				}
			}
		}

		public bool IsDvrSystem
		{
			get { return DvrPort > 0; }
			set
			{
				// Turning the flag on assigns the default port 18772 only when no port is set, so
				// an existing custom port is kept. Turning it off clears AlarmPopup and sets the
				// port to -1.
				if( value )
				{
					if( DvrPort <= 0 )
						DvrPort = 18772;
				}
				else
				{
					AlarmPopup	= false;
					DvrPort		= -1;
				}
			}
		}

		public int DvrPort
		{
			get { return _dvrPort; }
			set
			{
				if( _dvrPort != value )
				{
					// The derived IsDvrSystem event fires only when the port crosses zero:
					// changing 18772 to 18773 raises DvrPort alone, while 18772 to -1 raises both
					// events.
					bool rebuildTree = ( ( _dvrPort > 0 && value <= 0 ) || ( _dvrPort <= 0 && value > 0 ) );
				    _dvrPort = value;
					NotifyPropertyChanged( "DvrPort" );
					if( rebuildTree )
						NotifyPropertyChanged( "IsDvrSystem" );
				}
			}
		}

		public bool IsTdSystem
		{
			get { return TdPort > 0; }
			set
			{
				if( value )
				{
					// Follows the same rule as IsDvrSystem with default port 18776, but switching
					// it off leaves AlarmPopup untouched.
					if( TdPort <= 0 )
						TdPort = 18776;
				}
				else
					TdPort = -1;
			}
		}

		public bool AlarmPopup
		{
			get { return _alarmPopup; }
			set
			{
				// Alarm popup must be for a DVR, and is disabled for all other types of systems
				if( this.AlarmPopup != ( IsDvrSystem && value ) )
				{
				    _alarmPopup = IsDvrSystem && value;
					NotifyPropertyChanged( "AlarmPopup" );
				}
			}
		}

		public int TdPort
		{
			get { return _tdPort; }
			set
			{
				if( TdPort != value )
				{
					// Mirrors the DvrPort boundary check, but for IsTdSystem.
					bool rebuildTree = ( ( _tdPort > 0 && value <= 0 ) || ( _tdPort <= 0 && value > 0 ) );
				    _tdPort = value;
					NotifyPropertyChanged( "TdPort" );
					if( rebuildTree )
						NotifyPropertyChanged( "IsTdSystem" );
				}
			}
		}

		public string LogicalGrouping
		{
			get { return _cateogry; }
			set
			{
				if( string.Compare( LogicalGrouping, value ) != 0 )
				{
				    _cateogry= value;
					NotifyPropertyChanged( "LogicalGrouping" );
				}
			}
		}

		public string Name
		{
			get { return _name; }
			set
			{
				if( string.Compare( Name, value ) != 0 )
				{
					_name = value;
					NotifyPropertyChanged( "Name" );
				}
			}
		}

		/// <summary>
		/// This is for serialization only, do not use it
		/// </summary>
		[ DataMember( Name = "Password", Order = 10, IsRequired = false, EmitDefaultValue = false ) ]
        public string EncryptedPassword
		{
            get
            {
                if ( string.IsNullOrEmpty( _password ) )
                    return string.Empty;
                // Each serialization encrypts the in-memory password with PasswordUtility and
                // encodes the bytes as Base64 text; an empty or null password is written as an
                // empty string.
                return Convert.ToBase64String( PasswordUtility.EncryptPassword( _password ) );
            }

            set
            {
                if ( string.IsNullOrEmpty( value ) )
                {
                    _password = string.Empty;
                    return;
                }

                // Convert.FromBase64String throws FormatException on text that is not valid
                // Base64, which stops deserialization of the whole object.
                Byte[] encryptedBytes = Convert.FromBase64String( value );
                _password = PasswordUtility.DecryptPassword( encryptedBytes );
            }
		}

        /// <summary>
        /// Checks only the stored password, not the DVR fallback that the Password getter may
        /// return.
        /// </summary>
        public bool HasPassword { get { return !string.IsNullOrEmpty( _password ); } }

        public string Password
        {
            get
            {
                // With no stored password, this falls back to the password of a connected DVR
                // found through DvrSystem; otherwise it returns the stored value, which may be
                // empty or null.
                string pass = _password;
                if( string.IsNullOrEmpty( pass ) )
                {
                    IDVRSystem dvr = this.DvrSystem;
                    if( dvr != null && dvr.IsConnected )
                        pass = dvr.Password;
                }

                return pass;
            }
            set { _password = value; }
        }

        public bool HasUsername { get { return !string.IsNullOrEmpty( Username ); } }

        public string Username
        {
            get { return _userName; }
            set
            {
                if( string.Compare( Username, value ) != 0 )
                {
                    _userName = value;
                    NotifyPropertyChanged( "Username" );
                }
            }
        }

		public bool UseWindowsAuth
		{
			get { return _useWindowsAuth; }
            set { _useWindowsAuth = value; }
		}

		public ITransactionalDataSource DataSource
		{
			get
			{
                // Reuse the existing DVR connection if it exists
                IDVRSystem dvr = this.DvrSystem;
                // A DVR connection's data source is reused only when it implements
                // ITransactionalDataSource. Otherwise a lookup is made, keyed by DvrPort and
                // Username when a username is set, and by TdPort alone when it is not.
                if( this.IsDvrSystem && dvr != null )
                {
                    ITransactionalDataSource ds = dvr.DataSource as ITransactionalDataSource;
                    if( ds != null )
                        return ds;
                }
                
                if( this.HasUsername )
                    return SystemFactory.FindSystem< ITransactionalDataSource >( this.IpAddress, this.DvrPort, this.Username );
                else
                    return SystemFactory.FindSystem< ITransactionalDataSource >( this.IpAddress, this.TdPort );
			}
		}

		public IDVRSystem DvrSystem
		{
			get
			{
				if( this.HasUsername )
				    return SystemFactory.FindSystem< IDVRSystem >( this.IpAddress, this.DvrPort, this.Username );
				else
				    return SystemFactory.FindSystem< IDVRSystem >( this.IpAddress, this.DvrPort );
			}
		}

		/// <summary>
		/// Passworded counts as connected and Authenticating as connecting; both feed the change
		/// checks in the ConnectionState setter.
		/// </summary>
		public bool IsConnected { get { return ConnectionState == ConnectionState.Connected || ConnectionState == ConnectionState.Passworded; } }
		public bool IsConnecting { get { return ConnectionState == ConnectionState.Connecting || ConnectionState == ConnectionState.Authenticating; } }

		private object ConnectionStateLock = new object();
		public ConnectionState ConnectionState
		{
			get { return _connectionState; }
			set
			{
                // Handlers run while this lock is held, so another thread setting ConnectionState
                // waits until every event for this change has been raised.
                lock(ConnectionStateLock)
    				if( ConnectionState != value )
    				{
    					// The three derived flags are captured before the change so each gets its
    					// own event only if it flipped. Connecting to Connected raises
    					// ConnectionState, IsConnected and IsConnecting; Connected to Passworded
    					// raises ConnectionState alone.
    					bool wasConnected	= IsConnected;
    					bool wasConnecting	= IsConnecting;
    					bool wasUnreachable = IsUnreachable;

    				    _connectionState = value;
    					// The event is raised as ConnectionState so a listener bound to the
    					// state refreshes.
    					NotifyPropertyChanged( "ConnectionState" );
    					if( IsConnected != wasConnected )
    						NotifyPropertyChanged( "IsConnected" );

    					if( IsConnecting != wasConnecting )
    						NotifyPropertyChanged( "IsConnecting" );

                        if ( IsUnreachable != wasUnreachable )
                            NotifyPropertyChanged( "IsUnreachable" );
    				}
			}
		}

		public int ConnectionProgress
		{
			get { return _connectionProgress; }
			set
			{
				if( _connectionProgress != value )
				{
				    _connectionProgress = value;
					NotifyPropertyChanged( "ConnectionProgress" );
				}
			}
		}

        public bool IsUnreachable
        {
            get { return _connectionState == ConnectionState.Unreachable; }
            set
            {
                // Only moves between Disconnected and Unreachable; while connecting or connected,
                // the assignment is ignored. The nested ConnectionState setter takes the same lock
                // again, which Monitor allows on the same thread.
                lock( ConnectionStateLock )
                    switch( _connectionState )
                    {
                        case ConnectionState.Disconnected:
                        case ConnectionState.Unreachable:
                            ConnectionState = ( !value ? ConnectionState.Disconnected : ConnectionState.Unreachable );
                            break;
                    }
            }
        }

        private string _connectionStatus = string.Empty;

	    public string ConnectionStatus
		{
			get { return _connectionStatus; }
			set
			{
				if( _connectionStatus != value)
				{
					_connectionStatus = value;
					NotifyPropertyChanged( "ConnectionStatus" );					
				}
			}
		}
        #endregion // Properties

        #region INotifyPropertyChanged Members

        // Manually manage this since with DataContract the events will not be serialized
        event PropertyChangedEventHandler INotifyPropertyChanged.PropertyChanged
        {
            // Because this is an explicit interface event, subscribers must attach through an
            // INotifyPropertyChanged reference.
            add { _propertyChanged += value; }
            remove { _propertyChanged -= value; }
        }

        #endregion // INotifyPropertyChanged Members

        #region Methods

        /// <summary>
        /// Raises the event synchronously on the caller's thread with this object as sender; with
        /// no subscribers it does nothing.
        /// </summary>
        private void NotifyPropertyChanged( string propertyName )
        {
            if (_propertyChanged != null)
                _propertyChanged(this, new PropertyChangedEventArgs(propertyName));
        }

        #endregion // Methods

        #region IExtensibleDataObject Members

        /// <summary>
        /// Unknown elements found during deserialization are kept here and written back out, so
        /// data from a newer contract survives when this object is saved again.
        /// </summary>
        ExtensionDataObject IExtensibleDataObject.ExtensionData
        {
            get
            {
                return _extensionData;
            }
            set
            {
                _extensionData = value;
            }
        }

        #endregion // IExtensibleDataObject Members

        public override string ToString()
        {
            // Returns Name, so any display that relies on ToString shows the system name.
            return this.Name;
        }
	}
}
