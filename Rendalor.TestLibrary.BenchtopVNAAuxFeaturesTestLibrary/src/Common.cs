/*
 * Derives from the shared benchtop VNA common class, passing the selected test IDs, database
 * adapter and pipe name to its constructor and also keeping them in private fields.
 */
using Rendalor.DatabaseLibrary;

namespace Rendalor.TestLibrary.BenchtopVNAAuxFeaturesTestLibrary
{
    class Common : Rendalor.TestLibrary.BenchtopVNACommonTestLibrary.Common
    {
        private readonly long[] m_selectedTestID;
        private readonly Adapter m_databaseAdapter;
        private readonly string m_pipeName;

        public Common(long[] selectedTestID, Adapter databaseAdapter, string pipeName)
            : base(selectedTestID, databaseAdapter, pipeName)
        {
            m_selectedTestID = selectedTestID;
            m_databaseAdapter = databaseAdapter;
            m_pipeName = pipeName;
        }

        /// <summary>
        /// Adds no cleanup of its own and leaves disposal to the base class.
        /// </summary>
        protected override void Dispose(bool isDisposing)
        {
            base.Dispose(isDisposing);
        }
    }
}
