/*
 * Holds characters in a fixed-capacity circular buffer that is exposed to COM. Add writes at the
 * head index and Get reads at the tail index, and each index wraps to zero at the capacity. The
 * size count is what tells an empty buffer from a full one. Single-character Add, Get, Peek and
 * Clear lock on the instance itself.
 */
using System;
using System.Runtime.InteropServices;

namespace SyreLix
{
	[ClassInterface(ClassInterfaceType.AutoDual), ComVisible(true)]
	public class DataQueue
	{
		readonly char[] mQueue;
		readonly int mMaxSize;
		/// <summary>
		/// Head is the next write slot and tail the next read slot; the two are equal both when
		/// empty and when full.
		/// </summary>
		int mHead, mTail, mSize;
		readonly object mQueueLock;

		public DataQueue (int maxSize)
		{
			mMaxSize = maxSize;
			mQueue = new char[maxSize];
			mHead = 0;
			mTail = 0;
			mSize = 0;
			mQueueLock = this;
		}

		public bool IsEmpty
		{
			get { return (mSize == 0); }
		}

		public bool IsFull
		{
			get { return (mSize == mMaxSize); }
		}

		public int Length
		{
			get { return mSize; }
		}
		
		public int MaximumLength
		{
			get { return mMaxSize; }
		}

		public void Add (char c)
		{
			lock (mQueueLock)
			{
				if (IsFull) throw new Exception ("DataQueue Overflow.");
				mSize++;
				mQueue[mHead++] = c;
				// With capacity 4, a head of 3 advances to 4 and wraps to 0.
				if (mHead >= mMaxSize) mHead %= mMaxSize;
			}
		}

		public void Add (string data)
		{
			if ((mSize + data.Length) > mMaxSize)
				throw new Exception ("DataQueue Overflow.");
			foreach (char c in data)
				Add (c);
		}

		public char Get ()
		{
			char c;
			lock (mQueueLock)
			{
				if (IsEmpty) throw new Exception ("DataQueue Underflow");
				mSize--;
				c = mQueue[mTail++];
				if (mTail >= mMaxSize) mTail %= mMaxSize;
			}
			return(c);
		}

		/// <summary>
		/// On entry size is the requested count; on return it is the number read, and any unfilled
		/// array entries stay '\0'.
		/// </summary>
		public char[] Get (ref int size)
		{
			char[] c = new char[size];
			int i = 0;
			while ((mSize > 0) && (i < size))
				c[i++] = Get ();
			size = i;
			return(c);
		}
		
		public char[] Peek (ref int size)
		{
			char[] c = new char[size];
			int i = 0;
			int j = 0;
			lock (mQueueLock)
			{
				while ((mSize > i) && (i < size))
				{
					// Peek offsets from the tail by i and wraps, so it reads without moving mTail.
					j = mTail + i;
					if (j >= mMaxSize) j %= mMaxSize;
					c[i++] = mQueue[j];
				}
			}
			size = i;
			return c;
		}
		
		public void Clear ()
		{
			lock (mQueueLock)
			{
				// Resetting the indices is enough to empty the buffer; the old characters stay in
				// the array but can no longer be reached.
				mHead = 0;
				mTail = 0;
				mSize = 0;
			}
		}
	}
}
