global using NServiceStatus = Nevron.Dom.ServiceStatus;
using Nevron.Utility;


namespace Nevron.Dom 
{	
	#region ServiceStatus
	/// <summary>
	/// Indicates the status of a NService.	
	/// </summary>
	public enum ServiceStatus
	{
		/// <summary>
		/// The service is running 
		/// </summary>
		Started,
		/// <summary>
		/// The service is paused
		/// </summary>
		Paused,
        /// <summary>
		/// The service is stopped
		/// </summary>
		Stopped
	}
	#endregion
	
	#region INService
	/// <summary>
	/// Services move between Started, Paused and Stopped. The exact transitions depend on each
	/// implementation.
	/// </summary>
	public interface INService : INReferenceProvider
	{ 
		#region Properties
        /// <summary>
		/// Gets or sets the name of the service
		/// </summary>
		string Name
        {
            get;
            set;
        }
        #endregion

        #region Methods
        /// <summary>
        /// Starts the service
        /// </summary>
		void Start();
        /// <summary>
        /// Stops the service
        /// </summary>
        void Stop();
        /// <summary>
        /// Pauses the service
        /// </summary>
        void Pause();
        /// <summary>
        /// Resumes the service
        /// </summary>
        /// <remarks>
        /// The service has to be paused.
        /// </remarks>
        void Resume();
        /// <summary>
        /// Stops the service and the starts it again
        /// </summary>
        /// <remarks>
        /// This method is the same as calling Stop and Start.
        /// </remarks>
        void Restart();
        /// <summary>
        /// Returns the status of the service
        /// </summary>        
        ServiceStatus Status
        {
            get;
        }

        #endregion
    }
    #endregion
    
}
