/*
 * Reads the first command-line argument: SET clears and then reinstalls hooks through HookAdmin,
 * CLEAR only removes them, and anything else does nothing.
 */
namespace HookInstall
{
    class Program
    {
        static void Main(string[] args)
        {
            var hookAdmin = new LorlaVel.RMSHooks.HookAdmin();

            if (args == null || args.Length == 0)
                return;

            // Matching is exact and case-sensitive, and any later arguments are ignored.
            if (args[0] == "SET")
            {
                hookAdmin.ClearHooks();
                hookAdmin.SetHooks();
            }
            else if(args[0]=="CLEAR")
            {
               
                hookAdmin.ClearHooks();
            }
        }
    }
}
