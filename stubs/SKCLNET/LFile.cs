// Stand-in for the SKCLNET licensing library (licence files, class LFile), which is not available here.
// 003_ProgramDataAccess only creates an LFile (Module1.vb: Dim WithEvents licFile As New SKCLNET.LFile) and
// calls none of its members. This stand-in opens no licence file and grants no licence: the licence check
// stays in force.
namespace SKCLNET
{
    public class LFile
    {
    }
}
