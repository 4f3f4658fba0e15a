/*
 * Base for named services that keep a started flag and a nested pause count, raising Started,
 * Stopped, Paused and Resumed as these change. Start resets the count and Stop leaves it alone, so
 * a restarted service always begins unpaused. Pause and Resume nest: two Pause calls need two
 * Resume calls before Status reports Started again. As a reference provider it answers only for
 * types it is itself and does not forward to the provider it holds.
 */
using System;

using Nevron.Utility;

namespace Nevron.Dom
{
	public abstract class NService: 
		INService,
		INReferenceProvider,
		INReferenceHolder
	{
		#region Constructors
		/// <summary>
		/// Setting started here does not call OnStart, so no Started event fires for a service
		/// built as started.
		/// </summary>
		public NService(string name, bool started):
			base()
		{
			if(name == null)
				throw new ArgumentNullException("name");

			m_Name = name;

			m_nPauseCounter = 0;

			m_bStarted = started;
		}
		#endregion


		#region Events
		/// <summary>
		/// These delegate fields are not serialized, so subscribers must reattach after
		/// deserialization.
		/// </summary>
		[field:NonSerialized()]
		public event EventHandler Started;

		[field:NonSerialized()]
		public event EventHandler Stopped;

		[field:NonSerialized()]
		public event EventHandler Resumed;

		[field:NonSerialized()]
		public event EventHandler Paused;
		#endregion

		#region INService Members
		public virtual string Name
		{
			get
			{
				return m_Name;
			}

			set
			{
				m_Name = value;
			}
		}

		public virtual void Start()
		{
			if(m_bStarted)
				return;

			// reset the pause counter
			m_nPauseCounter = 0;

            m_bStarted = true;

            OnStart();
		}

		public virtual void Stop()
		{
			if(!m_bStarted)
				return;

            m_bStarted = false;
            
            OnStop();
		}

		public virtual void Pause()
		{
			if(!m_bStarted)
				return;

			// Paused fires on every call, not only the first.
			m_nPauseCounter++;

            OnPause();
		}

		public virtual void Resume()
		{
			// An extra Resume (counter already zero) is ignored.
			if(!m_bStarted || m_nPauseCounter == 0)
				return;

			// After two Pause calls, the first Resume leaves the count at 1, so handlers see
			// Resumed while Status is still Paused.
			m_nPauseCounter--;

            OnResume();
		}

		public virtual void Restart()
		{
			if(m_bStarted)
				Stop();
			Start();
		}

		public virtual ServiceStatus Status
		{
			get
			{
				if(!m_bStarted)
					return ServiceStatus.Stopped;
				// A stopped service reports Stopped whatever its count.
				if(m_nPauseCounter != 0)
					return ServiceStatus.Paused;
				return ServiceStatus.Started;
			}
		}
		#endregion

		#region INReferenceHolder Members

		public virtual object ProvideReference(Type referenceType)
		{
			if(referenceType.IsInstanceOfType(this))
				return this;
			
			return null;
		}

		public virtual void UpdateReferences(INReferenceProvider provider)
		{	
			m_Provider = provider;
		}

		public virtual void CreateNonSerializedObjects()
		{		
		}

		public virtual INReferenceProvider GetReferenceProvider()
		{
			return m_Provider;
		}
		#endregion

		#region Protected event handlers
		protected virtual void OnStart()
		{
			if(Started != null)
				Started(this, null);
		}

		protected virtual void OnStop()
		{
			if(Stopped != null)
				Stopped(this, null);
		}

		protected virtual void OnPause()
		{
			if(Paused != null)
				Paused(this, null);
		}
		protected virtual void OnResume()
		{
			if(Resumed != null)
				Resumed(this, null);
		}
		#endregion

		#region Private Row Data
		internal string m_Name;
		internal int m_nPauseCounter;
		internal bool m_bStarted;
		[NonSerialized]
		[NReferenceField()]
		protected INReferenceProvider m_Provider;
		#endregion
	}
}
