// Stand-in for OTVendorUtils2016's CNSLock: a named writer lock with a timeout (in milliseconds),
// within this process. Own code, written from 043's callers.
using System;
using System.Collections.Generic;
using System.Threading;

namespace OTVendorUtils2016
{
	public class CNSLock
	{
		private static readonly Dictionary<string, ReaderWriterLock> gLocks = new Dictionary<string, ReaderWriterLock>();
		private readonly ReaderWriterLock moLock;
		private readonly int mnTimeout;

		public CNSLock(string sMachine, string sName, int nTimeout)
		{
			lock (gLocks)
			{
				string sKey = sMachine + "\\" + sName;
				if (!gLocks.TryGetValue(sKey, out moLock))
					gLocks.Add(sKey, moLock = new ReaderWriterLock());
			}
			mnTimeout = nTimeout;
		}

		public void AcquireWriterLock()
		{
			moLock.AcquireWriterLock(mnTimeout);
		}

		public void ReleaseWriterLock()
		{
			moLock.ReleaseWriterLock();
		}
	}
}
