using System;
using System.ComponentModel;
using System.Reflection;
using System.Runtime.CompilerServices;
using Nevron.Utility;

namespace Nevron.Dom
{
	#region NServiceManager
	/// <summary>
	/// Provides core functionality for registering and working with NServices.
	/// </summary>
	public class NServiceManager : INReferenceHolder, INServiceManager, INReferenceProvider
	{
        #region Construction
		/// <summary>
		/// Default constructor.
		/// </summary>
		public NServiceManager()
		{
			m_Services = new System.Collections.ArrayList();
		}
        #endregion

        #region INReferenceHolder Members
		/// <summary>
		/// This method is used to update the reference of an object of a type, which implements the INReferenceHolder.
		/// The provider is stored and the references of all registered services are updated.
		/// </summary>
		/// <param name="provider">Reference provider.</param>
		public virtual void UpdateReferences( INReferenceProvider provider )
		{
			// store the reference provider
			m_Provider = provider;

			int count = m_Services.Count;

			for( int i = 0; i < count; i++ )
			{
				// Every service is given this manager, not the provider passed in. Services
				// therefore resolve references through ProvideReference, which checks sibling
				// services first and only then falls back to the stored provider.
				INReferenceHolder refHolder = m_Services[i] as INReferenceHolder;
				if( refHolder != null )
					refHolder.UpdateReferences( this );
			}
		}

		/// <summary>
		/// Creates non-serialized instances of types after deserialization.
		/// </summary>
		public virtual void CreateNonSerializedObjects()
        {
			int count = m_Services.Count;

			for( int i = 0; i < count; i++ )
			{
				INReferenceHolder refHolder = m_Services[i] as INReferenceHolder;
				if( refHolder != null )
					refHolder.CreateNonSerializedObjects();
			}
		}
        #endregion

        #region INReferenceProvider Members
		/// <summary>
		/// Retrieves the reference provider of the service manager
		/// </summary>
		public virtual INReferenceProvider GetReferenceProvider()
		{
			return m_Provider;
		}

		/// <summary>
		/// Provides a reference for a type name.
		/// </summary>
		/// <param name="referenceType">referenceType</param>
		public virtual object ProvideReference( Type referenceType )
		{
			//If the referenceType is the type of the Service Manager, return the Service Manager
			if ( referenceType.IsInstanceOfType( this ) )
				return this;

			// If there is such a service, return it
			INService service = GetServiceOfType( referenceType );
			// The first registered service that is an instance of the type is returned. A base
			// type or interface can match a derived service, so registration order decides which
			// one wins.
			if ( service != null )
				return service;

			//Otherwise ask the reference provider
			if ( m_Provider != null )
				return m_Provider.ProvideReference( referenceType );

			// Null means no service and no outer provider can supply the type.
			return null;
		}
		#endregion

        #region Methods

        #region Public
		/// <summary>
		/// Returns the service of the specified type registered with this service manager. 
		/// </summary>
		/// <param name="serviceType">Service type.</param>
		/// <returns>Returns the service of the specified type registered with this service manager. 
		/// Returns null if there is no such service.</returns>
		public virtual INService GetServiceOfType(Type serviceType)
		{
			// Get the amount of registered services    					
			int count = m_Services.Count;

			// iterate and test
			for( int i = 0; i < count; i++ )
			{
				INService curService = m_Services[i] as INService;
				if ( serviceType.IsInstanceOfType( curService ) )
					return curService;
			}

			// A service of the specified type is not registered with this service manager.
			return null;
		}

		/// <summary>
		/// Adds the specified service.
		/// </summary>
		public virtual void AddService( INService service )
		{
			if ( service == null )
				throw new ArgumentNullException( "service" );

			// Uniqueness is tested with IsInstanceOfType against the exact type being added. A
			// service deriving from an already registered type is still allowed, but a base-type
			// service added after a derived one is rejected.
			if ( ContainsServiceOfType( service.GetType() ) )
				throw new Exception( "Service of this type is already registered" );

			m_Services.Add( service );
			// OnServiceAdded runs after the service is in the list, so references it resolves
			// during UpdateReferences can already find it.
			OnServiceAdded( service );
		}

		/// <summary>
		/// Removes the specified service.
		/// </summary>
		public virtual void RemoveService( INService service )
		{
			if ( service == null )
				throw new ArgumentNullException( "service" );
			if ( !m_Services.Contains( service ) )
				throw new Exception( "This service is not registered" );

			m_Services.Remove( service );
			OnServiceRemoved( service );
		}

		/// <summary>
		/// Determines whether a service of the specified type is registered with this service manager.
		/// </summary>
		/// <param name="serviceType">Service type.</param>
		/// <returns>True if the manager contains a service of the specified type, false otherwise</returns>
		public virtual bool ContainsServiceOfType( Type serviceType )
		{
			int count = m_Services.Count;

			// iterate and test
			for( int i = 0; i < count; i++ )
			{
				// get current service
				object curService = m_Services[i];

				// test for match
				if ( serviceType.IsInstanceOfType( curService ) )
					return true;
			}

			// A service of the specified type is not registered with this service manager.
			return false;
		}

		/// <summary>
		/// Starts all registered services
		/// </summary>
		public virtual void StartAllServices()
		{
			int count = m_Services.Count;
			for ( int i = 0; i < count; i++ )
			{
				INService service = m_Services[i] as INService;
				service.Start();
			}
		}

		/// <summary>
		/// Stops all registered services
		/// </summary>
		public virtual void StopAllServices()
		{
			int count = m_Services.Count;
			for ( int i = 0; i < count; i++ )
			{
				INService service = m_Services[i] as INService;
				service.Stop();
			}
		}

		/// <summary>
		/// Pause all registered services
		/// </summary>
		public virtual void PauseAllServices()
		{
			int count = m_Services.Count;
			for ( int i = 0; i < count; i++ )
			{
				INService service = m_Services[i] as INService;
				service.Pause();
			}
		}

		/// <summary>
		/// Resume all registered services
		/// </summary>
		public virtual void ResumeAllServices()
		{
			int count = m_Services.Count;
			for ( int i = 0; i < count; i++ )
			{
				INService service = m_Services[i] as INService;
				service.Resume();
			}
		}
		#endregion

        #region Protected
		/// <summary>
		/// Called after a service has been added.
		/// </summary>
		protected virtual void OnServiceAdded( INService service )
		{
			//Update it's reference
			INReferenceHolder referenceHolder = service as INReferenceHolder;
			if ( referenceHolder != null )
				referenceHolder.UpdateReferences( this );

			OnServicesChanged();
		}

		/// <summary>
		/// Called after a service has been removed.
		/// </summary>
		protected virtual void OnServiceRemoved( INService service )
		{
			//Update it's reference
			INReferenceHolder referenceHolder = service as INReferenceHolder;
			if ( referenceHolder != null )
				referenceHolder.UpdateReferences( null );

			OnServicesChanged();
		}

		/// <summary>
		/// Raises the ServicesChanged event.
		/// </summary>
		protected virtual void OnServicesChanged()
		{
			if ( m_ServicesChanged != null )
				m_ServicesChanged( this, null );
		}
		#endregion
		#endregion

		#region Properties
		/// <summary>
		/// Gets the services registered with this service manager object.
		/// </summary>
		[Browsable( false )]
		public INService[] Services
		{
			get
			{
				// A copy is returned, so callers cannot change the registry through the array.
				return (INService[])m_Services.ToArray( typeof( INService ) );
			}
		}

		/// <summary>
		/// ServicesChanged Event
		/// </summary>
		public event EventHandler ServicesChanged
		{
			// The Synchronized attribute locks on the instance, so handler adds and removes from
			// different threads do not lose updates to the delegate field.
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				m_ServicesChanged += value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				m_ServicesChanged -= value;
			}
		}
		#endregion

		#region Fields
		/// <summary>
		/// Handlers of the ServicesChanged event.
		/// </summary>
		private EventHandler m_ServicesChanged;
		/// <summary>
		/// A collection, that stores the registered services.
		/// </summary>
		internal System.Collections.ArrayList m_Services;
		/// <summary>
		/// Reference to a reference provider
		/// </summary>
		[NonSerialized]
		[NReferenceField]
		internal INReferenceProvider m_Provider;
		#endregion

	}
	#endregion
}
