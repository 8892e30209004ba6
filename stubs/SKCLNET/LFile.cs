// Stand-in for the SKCLNET licensing library (licence files, class LFile), which is not available here.
// ProgramDataAccess creates an LFile and calls none of its members; Rendalor's OpenLicense opens the licence
// file with the product key. This stand-in grants no licence: OpenLicense always refuses, so the licence
// check stays in force.
namespace SKCLNET
{
    public class LFile
    {
        /// <summary>Always refuses the licence file (a non-zero result).</summary>
        public int OpenLicense(string fileName, string productKey)
        {
            return -1;
        }
    }
}
