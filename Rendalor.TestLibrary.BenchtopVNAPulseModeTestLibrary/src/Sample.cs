/*
 * Declares a pulse-mode test class that passes its constructor arguments to the shared VNA base
 * class and also keeps them in its own fields. Its one test method returns a numeric result code
 * and always sets progress to 100.
 */
using System;
using System.Threading;
using Rendalor.TestLibrary.Common;
using Rendalor.TestLibrary.BenchtopVNACommonTestLibrary;

namespace Rendalor.TestLibrary.BenchtopVNAPulseModeTestLibrary
{
    public class Sample : BenchtopVNACommonTestLibrary.Common
    {
        readonly long[] m_selectedTestID;
        readonly DatabaseLibrary.Adapter m_databaseAdapter;
        readonly string m_pipeName;

        public Sample(long[] selectedTestID, DatabaseLibrary.Adapter databaseAdapter, string pipeName): base(selectedTestID, databaseAdapter, pipeName)
        {
            m_selectedTestID = selectedTestID;
            m_databaseAdapter = databaseAdapter;
            m_pipeName = pipeName;
        }

        protected override void Dispose(bool isDisposing)
        {
            base.Dispose(isDisposing);
        }

        public int SampleTest()
        {
            // The try body replaces this starting value with ErrorCode, which is returned unless a
            // handler below runs.
            ReturnCode functionReturnCode = ReturnCode.TerminateCode;

            try
            {
                functionReturnCode = ReturnCode.ErrorCode;
            }
            catch (ThreadAbortException) { functionReturnCode = ReturnCode.TerminateCode; }
            catch (Exception e) { ReportError(e.Message); functionReturnCode = ReturnCode.ExceptionCode; }
            finally { ProgressBar = 100; }

            // Cast to int so callers get the numeric code.
            return (int)functionReturnCode;
        }

    }
}
