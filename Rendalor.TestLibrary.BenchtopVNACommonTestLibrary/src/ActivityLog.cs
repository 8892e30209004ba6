using System.Windows.Forms;

namespace Rendalor.TestLibrary.BenchtopVNACommonTestLibrary
{
    /// <summary>
    /// Activity log window of the characterization jobs: Characterization.ReportActivity appends
    /// each line to txtActivity and scrolls to it.
    /// </summary>
    public partial class ActivityLog : Form
    {
        public ActivityLog()
        {
            InitializeComponent();
        }
    }
}
