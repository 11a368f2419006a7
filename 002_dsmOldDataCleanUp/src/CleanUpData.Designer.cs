using dsmOldDataCleanUp.My;               
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Data.OleDb;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using JRO;

namespace dsmOldDataCleanUp
{
    [global::Microsoft.VisualBasic.CompilerServices.StandardModule()]
    internal sealed class CleanUpData
    {
        public const string RegCleanUpEndRequest = "CleanUpEndRequerst";
        public const string RegCleanUpworking = "CleanUpworking";
    }
}
