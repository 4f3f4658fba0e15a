/*
 * Stores object values under int keys in a sorted array of buckets, each bucket holding up to four
 * values for keys that differ only in their two low bits. SplitKey turns a key into a bucket key
 * and a slot from 0 to 3. FindBucket binary searches the array and also gives the insertion point,
 * and SetValue and Remove grow or shrink the array one bucket at a time. A per-bucket flag byte
 * records which slots are set, so a stored null still counts as present; an empty storage keeps no
 * array at all.
 */
using System;

namespace Nevron.Dom
{
	/// <summary>
	/// The NSequentialPropertyStorage is used for efficient keeping some 
	/// fields of a class sorted and taking into account not all object instances.
	/// It is a good replacement to keeping a HashTable storage for a class, when 
	/// this field is not set often in the different class instances 
	/// </summary>
	public class NSequentialPropertyStorage
	{
		#region Constructors and Destructor

		public NSequentialPropertyStorage()
		{
			m_Buckets = null;
		}
		#endregion

		#region Public Methods

		/// <summary>
		/// Tests the slot's flag bit rather than the value, so a key set to null is still
		/// contained.
		/// </summary>
		public bool Contains(int key)
		{
			int bucketIndex;
			byte bucketValue;

			ushort bucketKey = SplitKey(key, out bucketValue);
			if(!FindBucket(bucketKey, out bucketIndex))
				return false;

			switch(bucketValue)
			{
				case 0:	
					return ((m_Buckets[bucketIndex].m_Flags & (byte)NBucket.ValueMask.Value1) != 0);
				case 1:							
					return ((m_Buckets[bucketIndex].m_Flags & (byte)NBucket.ValueMask.Value2) != 0);
				case 2:						
					return ((m_Buckets[bucketIndex].m_Flags & (byte)NBucket.ValueMask.Value3) != 0);
				case 3:						
					return ((m_Buckets[bucketIndex].m_Flags & (byte)NBucket.ValueMask.Value4) != 0);
			}
			return false;
		}
		public object GetValue(int key)
		{
			bool bFoundNeglect;
			return GetValue(key, out bFoundNeglect);
		}
		/// <summary>
		/// found separates a stored null from a missing key, since both return null.
		/// </summary>
		public object GetValue(int key, out bool found)
		{
			found = false;

			int bucketIndex;
			byte bucketValue;

			ushort bucketKey = SplitKey(key, out bucketValue);
			if(!FindBucket(bucketKey, out bucketIndex))
				return null;

			switch(bucketValue)
			{
				case 0:	if((m_Buckets[bucketIndex].m_Flags & (byte)NBucket.ValueMask.Value1) == 0)
							return null;

						found	 = true;
						return m_Buckets[bucketIndex].m_Value1;

				case 1:	if((m_Buckets[bucketIndex].m_Flags & (byte)NBucket.ValueMask.Value2) == 0)
							return null;

						found	 = true;
						return m_Buckets[bucketIndex].m_Value2;

				case 2:	if((m_Buckets[bucketIndex].m_Flags & (byte)NBucket.ValueMask.Value3) == 0)
							return null;

						found	 = true;
						return m_Buckets[bucketIndex].m_Value3;

				case 3:	if((m_Buckets[bucketIndex].m_Flags & (byte)NBucket.ValueMask.Value4) == 0)
							return null;

						found	 = true;
						return m_Buckets[bucketIndex].m_Value4;
			}
			return null;
		}
		public void SetValue(int key, object value)
		{
			int bucketIndex;
			byte bucketValue;

			ushort bucketKey = SplitKey(key, out bucketValue);

			// On a miss, FindBucket has already given the index that keeps the array sorted; a
			// zeroed bucket is inserted there and then given its key.
			if(!FindBucket(bucketKey, out bucketIndex))
			{
				InsertBucket(bucketIndex);
				m_Buckets[bucketIndex].m_BucketKey = bucketKey;
			}

			switch(bucketValue)
			{
				case 0:						
					m_Buckets[bucketIndex].m_Flags |= (byte)NBucket.ValueMask.Value1;
					m_Buckets[bucketIndex].m_Value1 = value;
					break;
				case 1:						
					m_Buckets[bucketIndex].m_Flags |= (byte)NBucket.ValueMask.Value2;
					m_Buckets[bucketIndex].m_Value2 = value;
					break;
				case 2:						
					m_Buckets[bucketIndex].m_Flags |= (byte)NBucket.ValueMask.Value3;
					m_Buckets[bucketIndex].m_Value3 = value;
					break;
				case 3:						
					m_Buckets[bucketIndex].m_Flags |= (byte)NBucket.ValueMask.Value4;
					m_Buckets[bucketIndex].m_Value4 = value;
					break;
			}
		}
		public void Clear()
		{
			m_Buckets = null;
		}
		public void Remove(int key)
		{
			byte bucketValue;
			int bucketIndex;

			ushort bucketKey = SplitKey(key, out bucketValue);
			if(!FindBucket(bucketKey, out bucketIndex))
				return;

			switch(bucketValue)
			{
				case 0:						
					// Each DropValueMask value clears exactly one of the four low flag bits; for
					// example, flags 0x05 & 0x0B leaves 0x01.
					m_Buckets[bucketIndex].m_Flags &= (byte)NBucket.DropValueMask.Value1;
					break;
				case 1:						
					m_Buckets[bucketIndex].m_Flags &= (byte)NBucket.DropValueMask.Value2;
					break;
				case 2:						
					m_Buckets[bucketIndex].m_Flags &= (byte)NBucket.DropValueMask.Value3;
					break;
				case 3:						
					m_Buckets[bucketIndex].m_Flags &= (byte)NBucket.DropValueMask.Value4;
					break;
			}

			// A bucket left with no flags is removed, and removing the last bucket sets m_Buckets
			// to null, which is what IsEmpty checks.
			if(m_Buckets[bucketIndex].m_Flags == 0)
				RemoveBucket(bucketIndex);
		}
		#endregion

		#region Properties
		public bool IsEmpty
		{
			get
			{
				return m_Buckets == null;
			}
		}
		#endregion

		#region Implementation
		/// <summary>
		/// Key 13 gives slot 13 &amp; 3 = 1 and bucket key 12, so keys 12 to 15 share one bucket;
		/// the cast keeps only the low 16 bits of the masked key.
		/// </summary>
		private ushort SplitKey(int key, out byte bucketValue)
		{
			bucketValue = (byte)(key & 3);
			return (ushort)(key  & 0xFFFFFFFC);
		}
		/// <summary>
		/// Binary search over m_BucketKey. On a miss, the last probed index is adjusted to the
		/// insertion point: with keys 4 and 12, searching for 8 probes index 0 and then index 1,
		/// and returns false with index 1, between them.
		/// </summary>
		private bool FindBucket(ushort bucketKey, out int bucketIndex)
		{
			if(m_Buckets == null)
			{
				bucketIndex = 0;
				return false;
			}

			int right = m_Buckets.Length - 1;
			int left  = 0;
			int testIndex;
			ushort testKey;

			do
			{
				testIndex = (right + left)/2;
				testKey = m_Buckets[testIndex].m_BucketKey;

				if(testKey == bucketKey)
				{
					bucketIndex = testIndex;
					return true;
				}
	
				if(testKey > bucketKey)
				{
					right = testIndex - 1;
				}
				else
				{
					left = testIndex + 1;
				}
			}
			while(right >= left);

			if(bucketKey > testKey)
				bucketIndex = testIndex+1;
			else
				bucketIndex = testIndex;

			return false;
		}
		private void InsertBucket(int bucketIndex)
		{
			if(m_Buckets == null)
			{
				m_Buckets = new NBucket[1];
				return;
			}

			// Copies the buckets before the index in place and shifts the rest up by one, leaving
			// a default bucket with no flags at bucketIndex.
			NBucket[] newBuckets = new NBucket[m_Buckets.Length + 1];
	
			if(bucketIndex > 0)
				Array.Copy(m_Buckets, 0, newBuckets, 0, bucketIndex);
	
			int numCopy = m_Buckets.Length - bucketIndex;
			if(numCopy > 0)
				Array.Copy(m_Buckets, bucketIndex , newBuckets, bucketIndex + 1, numCopy);

			m_Buckets	= newBuckets;
		}
		private void RemoveBucket(int bucketIndex)
		{
			if(m_Buckets.Length == 1)
			{
				m_Buckets = null;
				return;
			}

			// Closes the gap by shifting the buckets after the index down by one.
			NBucket[] newBuckets = new NBucket[m_Buckets.Length - 1];
	
			if(bucketIndex > 0)
				Array.Copy(m_Buckets, 0, newBuckets, 0, bucketIndex);
	
			int numCopy = m_Buckets.Length - bucketIndex - 1;
			if(numCopy > 0)
				Array.Copy(m_Buckets, bucketIndex + 1 , newBuckets, bucketIndex, numCopy);

			m_Buckets	= newBuckets;
		}
		#endregion

		#region Data Members
		private NBucket[] m_Buckets;
		#endregion

		#region Nested Declarations
		/// <summary>
		/// Value slots 1 to 4 match key slots 0 to 3 and flag bits 0x01 to 0x08.
		/// </summary>
		private struct NBucket
		{
			public ushort m_BucketKey;
			public byte	  m_Flags;
			public object m_Value1;
			public object m_Value2;
			public object m_Value3;
			public object m_Value4;

			[Flags]
			public enum ValueMask : byte
			{
				Value1 = 0x01,
				Value2 = 0x02,
				Value3 = 0x04,
				Value4 = 0x08,
			}
			[Flags]
			public enum DropValueMask : byte
			{
				Value1 = 0x0E,
				Value2 = 0x0D,
				Value3 = 0x0B,
				Value4 = 0x07,
			}
		}
		#endregion
	}
}
