/*
 * Supplies the support types that a Visual Basic project's My namespace expects: an application
 * object based on the console application base, a resources module and a computer object.
 * Resources builds one ResourceManager for the embedded resources named
 * dsmOldDataCleanUp.Resources the first time it is asked for, and keeps that instance for later
 * calls. Culture holds a culture that starts as null and is only stored and returned here.
 */
using dsmOldDataCleanUp.My;               
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.ComponentModel;
using System.Data.OleDb;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using JRO;

namespace dsmOldDataCleanUp
{
namespace My
{
    // MyApplication
    [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
    [global::System.CodeDom.Compiler.GeneratedCode("MyTemplate", "8.0.0.0")]
    internal class MyApplication : Microsoft.VisualBasic.ApplicationServices.ConsoleApplicationBase
    {
        /// <summary>
        /// The constructor is empty; all behavior comes from the console application base class.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCode()]
        public MyApplication() : base()
        {
        }
    }
    namespace Resources
    {
        // Resources
        [global::Microsoft.VisualBasic.CompilerServices.StandardModule()]
        [global::System.Diagnostics.DebuggerNonUserCode()]
        [global::System.CodeDom.Compiler.GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
        [global::Microsoft.VisualBasic.HideModuleName()]
        internal sealed class Resources
        {

            /// <summary>
            /// Cached ResourceManager, which stays null until ResourceManager is first read.
            /// </summary>
            static global::System.Resources.ResourceManager resourceMan;

            /// <summary>
            /// Starts as null; only the Culture property reads or writes it.
            /// </summary>
            static global::System.Globalization.CultureInfo resourceCulture;


            [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Advanced)]
            internal static global::System.Resources.ResourceManager ResourceManager
            {
                get
                {
                    // The first read builds the manager from this assembly's resources, and later
                    // reads return the same instance.
                    if ((object.ReferenceEquals(resourceMan, null)))
                    {
                        global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("dsmOldDataCleanUp.Resources", typeof(Resources).Assembly);
                        resourceMan = temp;
                    }
                    return resourceMan;
                }
            }

            [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Advanced)]
            internal static global::System.Globalization.CultureInfo Culture
            {
                get
                {
                    return resourceCulture;
                }
                set
                {
                    resourceCulture = value;
                }
            }
        }
    }

    // MyComputer
    [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
    [global::System.CodeDom.Compiler.GeneratedCode("MyTemplate", "8.0.0.0")]
    internal class MyComputer : Microsoft.VisualBasic.Devices.Computer
    {
        /// <summary>
        /// The constructor is empty; all members come from the VisualBasic Computer base class.
        /// </summary>
        [global::System.Diagnostics.DebuggerHidden()]
        [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
        public MyComputer() : base()
        {
        }
    }
}
}
