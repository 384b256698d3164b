/*
 * Defines shared enums for wizard page actions, account choices and install modes, and a delegate
 * taking two integers and returning Boolean.
 */
using System;

namespace SetupHelper
{    
    public enum WizardPageAction
    {
        Back = 12,

        Next = 1,
        Cancel = 2,
        
        Abort = 3,
        
        Retry = 4
    }
 
    public enum AccountID
    {
        SYSTEM,
        NETWORK_SERVICE
    }

    public enum ActionMode
    {
        Install,
        Upgrade,
        NotInstall
    }
}
namespace SetupHelper
{
    public delegate Boolean EnumWindowCallback(int hwnd, int lParam);
}
