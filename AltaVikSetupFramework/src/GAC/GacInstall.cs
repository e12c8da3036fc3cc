/*
 * Finds, removes or adds assemblies in the global assembly cache through the Wrapper class.
 * Removal looks up the first listed entry whose name matches and passes that same list object back
 * for removal.
 */
using System.Collections;

namespace AltaVik.SetupFramework.GAC
{
	/// <summary>
	/// Summary description for GacInstall.
	/// </summary>
	public class GacInstall
	{
        public static bool GACRemove(string AssemblyName)
        {
            ArrayList list = Wrapper.GetGacAssemblies();
            object toRemove = null;
            foreach (var assemblyObject in list)
            {
                AssemInfo assem = new AssemInfo(assemblyObject);
                if (assem.Name == AssemblyName)
                {
                    toRemove = assemblyObject;
                    break;
                }
            }
            // No match counts as success, so removing an absent assembly returns true.
            if (toRemove != null)
                return Wrapper.RemoveAssemblyFromGac(toRemove);  
            return true ;
        }



        public static int GACAdd(string assemblyFileName)
        {
            return Wrapper.AddAssemblytoGac(assemblyFileName);
        }
    }
}
