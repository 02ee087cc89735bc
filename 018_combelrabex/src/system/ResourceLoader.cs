/*
 * Reads a text resource from the assembly that called loadResource, returning null on any failure.
 */
using System;

namespace com.belrabex.system
{
    public class ResourceLoader
    {
        public string loadResource(string path)
        {
            
            try {
				return Storage.newAssemblyResourceStorage(path, System.Reflection.Assembly.GetCallingAssembly()).read();
			} catch (Exception){
                return null;
			}
        }
    }
}
