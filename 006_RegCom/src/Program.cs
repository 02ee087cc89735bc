/*
 * Picks one of two fixed sequences of RegisterAddIn calls from command-line flags: -clear runs the
 * clearing calls, otherwise the registering ones, and in both branches -allusers selects the
 * all-users variant of the final load-behavior call.
 */
using Microsoft.VisualBasic;
using System;
using System.Linq;
using VallaNor;

namespace RegCom
{
    static class Module1
    {
        [STAThread]
        public static void Main()
        {
            // Flags match whole arguments, case-sensitively and in any position; with no flags or
            // any other argument, the registering branch runs.
            if (Environment.GetCommandLineArgs().Contains("-clear"))
            {
                RegisterAddIn.ClearTP();

                if (Environment.GetCommandLineArgs().Contains("-allusers"))
                {
                    RegisterAddIn.ClearLoadBehaviorForAllUsers();
                }
                else
                {
                    RegisterAddIn.ClearLoadBehavior();
                }
            }
            else
            {
                RegisterAddIn.RegisterTP();
                RegisterAddIn.AddAlwaysLoadedSetting();

                if (Environment.GetCommandLineArgs().Contains("-allusers"))
                {
                    RegisterAddIn.EnableLoadBehaviorForAllUsers();
                }
                else
                {
                    RegisterAddIn.EnableLoadBehavior();
                }
            }
        }
    }
}
