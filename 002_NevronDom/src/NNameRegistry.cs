using System;
using System.Collections;
using System.ComponentModel;
using Nevron.Utility;

namespace Nevron.Dom 
{
	#region NNameRegistry
	/// <summary>
	/// A process-wide map from names to integer keys. All access goes through a lock on the map.
	/// </summary>
	public sealed class NNameRegistry
	{
		#region Servces

		/// <summary>
		/// Registers the specified name with the name key
		/// </summary>
		/// <param name="name"></param>
		/// <returns></returns>
		public static int RegisterName( string name )		
		{
            // check the name and see if we have a corresponding key already
            // for it.
			CheckName (name);

            // The key is the case-insensitive hash of the name, so two different names can receive
            // the same key. The map itself compares names case-sensitively, so "Fill" and "fill"
            // are separate entries that share one key.
            int nameKey = 0;
            lock (s_NameToKeyMap)
            {
                // check if the name has been registered
                if (s_NameToKeyMap.Contains(name))
                    nameKey = (int)s_NameToKeyMap[name];
                else
                {
                    // if not generate a new key for it
                    nameKey = s_HashCodeProvider.GetHashCode(name);
                    // Registering the same name again returns the stored key without changing it.
                    s_NameToKeyMap[name] = nameKey;
                }
            }
            return nameKey;
		}

        /// <summary>
        /// Returns the key of the specified registered name
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        public static int GetNameKey(string name)
        {
            // check the name and see if we have a corresponding key already
            // for it.
            CheckName(name);

            // Unlike RegisterName, this never adds an entry. An unknown name throws instead of
            // returning 0.
            int nameKey = 0;
            lock (s_NameToKeyMap)
            {
                // check if the name has been registered
                if (!s_NameToKeyMap.Contains(name))
                    throw new InvalidOperationException("The specified property name has not been registered");

                nameKey = (int)s_NameToKeyMap[name];
            }
            return nameKey;
        }
     
		/// <summary>
		/// Returns true if the specified name has been registered
		/// </summary>
		/// <param name="name"></param>
		/// <returns></returns>
		public static bool ContainsName (string name)
		{
			// A null or empty name throws before the lock is taken, so it can never be registered.
			CheckName (name);

            bool isContainedName;

            lock (s_NameToKeyMap) // synchronized
            {
                // check if the name has been registered
                isContainedName = s_NameToKeyMap.Contains(name);
            }

            return isContainedName;			
		}
		#endregion

		#region Implementation

		/// <summary>
		/// Checks the specified name
		/// </summary>
		/// <param name="name"></param>
		private static void CheckName (string name)
		{
            // check the name
			if (name == null)
				throw new ArgumentNullException("name");
			if (name.Length == 0)
				throw new ArgumentException("name must not be with zero length", "name"); 
		}
		#endregion

		#region Fields
		
		// maps of names to keys
        private static Hashtable s_NameToKeyMap;

        // provider for the hash codes of the names
        private static CaseInsensitiveHashCodeProvider s_HashCodeProvider;

		#endregion
        #region Constructors / Destructor

		/// <summary>
		/// Constructor
		/// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public NNameRegistry()
        {
        }
        /// <summary>
        /// Both static fields are created once, before any static member runs. This is why the
        /// methods never check them for null.
        /// </summary>
        static NNameRegistry()
		{
            // create a hash based storage for the name <-> key maps
            s_NameToKeyMap       = new Hashtable();

			// This provider is marked obsolete in later frameworks. The hash it yields depends on
			// the current culture.
			s_HashCodeProvider = new CaseInsensitiveHashCodeProvider();
        }
        #endregion
    }
    #endregion
}
