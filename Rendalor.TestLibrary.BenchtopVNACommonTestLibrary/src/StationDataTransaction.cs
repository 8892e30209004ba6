/*
 * Extends a database transaction, built from a local assets file, with one call that deletes every
 * CharData row sharing an InfoID.
 */
using Rendalor.DatabaseLibrary;
using System.Data.SqlClient;


using MatrixLibrary;

namespace Rendalor.TestLibrary.BenchtopVNACommonTestLibrary
{
	internal class StationDataTransaction : Rendalor.DatabaseLibrary.Transaction
	{
		public StationDataTransaction(string localAssetsFilename) : base(localAssetsFilename) { }

		public void DeleteCharData(long infoID)
		{
			// The numeric id is appended directly to the SQL text.
			this.NonQuery("DELETE FROM CharData WHERE InfoID=" + infoID);
		}
	}
}
