namespace com.belrabex.system
{
	using System;
	using System.IO;
	using System.Reflection;
	using com.belrabex.std;
	
	/// <summary> Represents a storage system. A storage is either a file or an embedded
	/// assembly resource, depending on the method used for its creation.
	/// </summary>
	public class Storage
	{
		//---------------------------------------------------------------------
		//---------- Resource storage creation
		
		/// <summary> Create storage based on a file path.
		/// 
		/// </summary>
		/// <param name="name">file path
		/// </param>
		/// <returns> newly create storage
		/// </returns>
		public static Storage newStorage(System.String name)
		{
			// The path is not checked or resolved here; a missing file only shows up when the
			// storage is read or listed.
			Storage res = new Storage();
			res.file = new FileInfo(name);
			res.type = TYPE_FILE;
			return res;
		}

		/// <summary>
		/// The child inherits the parent's kind. File children join with a backslash, and resource
		/// children join with a single slash, so "a/" + "b" and "a" + "b" both give "a/b".
		/// </summary>
		public static Storage newStorageWithParent(Storage parent, System.String name)
		{
			Storage res = new Storage();
			res.type = parent.type;
			if (parent.type == TYPE_FILE)
			{
				res.file = new FileInfo(parent.file.FullName + "\\" + name);
			}
			
			else
			{
				res.resourceName = parent.resourceName + (StringTools.EndsWith(parent.resourceName, "/")?"":"/") + name;
				res.assembly = parent.assembly;
			}
			
			return res;
		}
		
		/// <summary> Create resource storage for the calling assembly.
		/// </summary>
		/// <param name="name">
		/// </param>
		/// <returns> newly create storage
		/// </returns>
		public static Storage newResourceStorage(System.String name)
		{
			return newAssemblyResourceStorage(name, Assembly.GetCallingAssembly());
		}
		
		/// <summary> Create resource storage instance for a given resource name and assembly.
		/// If <code>name</code> does not start with a slash it will be prepended
		/// with default resource location; this way this method is compatible with
		/// newResourceStorage(String).
		/// </summary>
		/// <param name="name">      resource name relative to the default location, or
		/// absolute when starting with a slash
		/// </param>
		/// <param name="assembly">associated assembly
		/// </param>
		/// <returns> newly created storage
		/// </returns>
		public static Storage newAssemblyResourceStorage(System.String name, Assembly assembly)
		{
			Storage res = new Storage();
			res.type = TYPE_RESOURCE;
			// Names without a leading slash are put under DEFAULT_RESOURCE_LOCATION. A leading
			// slash is stripped, so "/x/y" becomes the absolute resource name "x/y".
			if (!StringTools.StartsWith(name, "/"))
			{
				name = DEFAULT_RESOURCE_LOCATION + name;
			}
			else
			{
				name = name.Substring(1);
			}
			
			res.resourceName = name;
			res.assembly = assembly;
			return res;
		}
		
		//------------------------------------------------------------------------------------
		//------------------------------------ STORAGE METHODS -------------------------------
		//------------------------------------------------------------------------------------
		
		//------------------------------------ FILE STORAGE METHODS
		//------------------------------------
		
		/// <summary> Get file's children. If underlying file is a directory children are other
		/// files whose path starts with file path. Returned file names will overlap
		/// file path. If underlying file is not a directory return empty list.
		/// 
		/// </summary>
		/// <returns> file children of this directory
		/// </returns>
		public System.String[] list()
		{
			if (this.type == TYPE_RESOURCE)
				notImplemented();
			
			// Each path from GetFiles starts with the directory path plus one separator. Cutting
			// pl + 1 characters leaves the bare file name, for example "C:\d" and "C:\d\a.txt"
			// give "a.txt".
			int pl = file.FullName.Length;
			System.String[] files = Directory.GetFiles(file.FullName);
			for (int i = 0; i < files.Length; i++)
			{
				files[i] = files[i].Substring(pl + 1);
			}
			
			return files;
		}
		
		/// <summary> Reads entire file and return its content embedded into a String.
		/// 
		/// 
		/// </summary>
		/// <returns> entire file content placed into a String
		/// </returns>
		public System.String read()
		{
			// Any type other than TYPE_FILE is read as an embedded resource.
			if (this.type == TYPE_FILE)
			{
				return readFile();
			}
			else
			{
				return readResource();
			}
		}
	
		private System.String readFile()
		{
			try
			{
				StreamReader sr = new StreamReader(file.FullName);
				System.String output = sr.ReadToEnd();
				sr.Close();
				return output;
			}
			catch (System.Exception e)
			{
				throw e;
			}
		}

        /// <summary>
        /// Returns null when the assembly has no resource with this name; no exception is thrown
        /// for a missing resource.
        /// </summary>
        private System.String readResource()
        {
            String content = null;
            using (Stream resourceStream = this.getResourceStream())
            {
                if (resourceStream != null)
                {
                    using (StreamReader reader = new StreamReader(resourceStream))
                    {
                        content = reader.ReadToEnd();
                    }
                }
            }
            return content;
        }

        private Stream getResourceStream()
        {
            // Manifest resource names use dots, so "com/belrabex/resources/x.txt" is looked up as
            // "com.belrabex.resources.x.txt".
            string name = resourceName.Replace('/', '.');
            return this.assembly.GetManifestResourceStream(name);
        }


        //------------------------------------ BOTH STORAGES METHODS
        //------------------------------------
		
		
		/// <summary> Writes <code>Str</code> to file overriding its content. If file does not
		/// exist create it.
		/// 
		/// </summary>
		/// <param name="str">write given string
		/// </param>
		public void  write(System.String str)
		{
			writeOrAppend(str, false);

        }
		
		public void writeBinary(byte[] bs)
		{
			// Resource storages are read-only; every write path throws through notImplemented
			// before touching the file.
			if (this.type == TYPE_RESOURCE)
				notImplemented();
			try
			{
				System.IO.File.WriteAllBytes(file.FullName, bs);
			}
			catch (System.Exception e)
			{
				throw e;
			}
        }

		
		/// <summary> Appends <code>Str</code> to file, no matter its type, file or directory. If
		/// file does not exist create it. This method is not implemented for
		/// directories.
		/// 
		/// </summary>
		/// <param name="str">append string
		/// </param>
		public void  append(System.String str)
		{
			writeOrAppend(str, true);
		}
		
		/// <summary> Write or append given string to underlying file. If <code>append</code> is true,
		/// new string content is write at end of existing, old, content; otherwise
		/// new string will overwrite old, existing, content. If underlying file does
		/// not exist create it.
		/// 
		/// </summary>
		/// <param name="str">    string to write
		/// </param>
		/// <param name="append"> true to write new string after old content
		/// </param>
		public void  writeOrAppend(System.String str, bool append)
		{
			if (this.type == TYPE_RESOURCE)
				notImplemented();
			try
			{
				// With append false the file is truncated; with true the text goes after the
				// existing content. Either way the file is created if it does not exist.
				StreamWriter sw = new StreamWriter(file.FullName, append);
				sw.Write(str);
				sw.Flush();
				sw.Close();
			}
			catch (System.Exception e)
			{
				throw e;
			}
		}

		/// <summary> Test if it is a directory. For resource storages a directory is a
		/// resource name ending with a slash.
		/// 
		/// </summary>
		/// <returns> true if storage is a directory, false otherwise
		/// </returns>
		public bool isDirectory()
		{
			if (this.type == TYPE_FILE)
			{
				// For files, a storage is a directory only if the path exists on disk as a
				// directory.
				return Directory.Exists(file.FullName);
			}
			else
			{
				// in resource case a directory is marked with a final /
				return StringTools.EndsWith(this.resourceName, "/");
			}
		}
		
		/// <summary> Test if underling storage exist. This method return true only if underling
		/// file exists, no matter file type.
		/// 
		/// </summary>
		/// <returns> true if underling file exists, false otherwise
		/// </returns>
		public bool exists()
		{
			if (this.type == TYPE_FILE)
			{
				// File.Exists is false for a directory, so a directory storage reports exists() as
				// false.
				return File.Exists(file.FullName);
			}
			else
			{
				// Resource lookup uses the same slash-to-dot mapping as getResourceStream.
				return assembly.GetManifestResourceInfo(this.resourceName.Replace('/','.')) != null;
			}
			
		}
		
		/// <summary> Create, if needed, directories in underlying file canonical path. This directory
		/// includes the one represented by this storage. This method is not implemented
		/// for resource storages.
		/// </summary>
		public void  mkdirs()
		{
			if (this.type == TYPE_RESOURCE)
				notImplemented();
			Directory.CreateDirectory(file.FullName);
		}
		
		/// <summary> Get parent. If resource file, it's path is "/" terminated directory.</summary>
		/// <returns> this storage parent </returns>
		public Storage getParent()
		{
			if(type == TYPE_FILE)
			{
				// file.Directory is null for a root path, which makes this line throw.
				return Storage.newStorage(file.Directory.FullName);
			}
			else
			{
				//Structure without the latest name
				String s = this.resourceName;
				// A trailing slash is dropped first, so the parent of "a/b/" is "a/", not "a/b/".
				if(StringTools.EndsWith(s, "/"))
					s = s.Substring(0, s.Length - 1);
				
				// The name is kept up to and including the last slash: "a/b/c" gives "a/b/". With
				// no slash the result is "", which the leading "/" below turns into the empty
				// absolute name.
				s = s.Substring(0, s.LastIndexOf('/') + 1);

				// The leading slash marks the name as absolute, so the default location is not
				// added a second time.
				return Storage.newAssemblyResourceStorage("/" + s, this.assembly);
			}
		}
		
		/// <summary> Load entire file and return its content embedded into a String.
		/// 
		/// </summary>
		/// <param name="fileName">path to file
		/// </param>
		/// <returns> entire file content
		/// </returns>
		public static System.String loadFile(System.String fileName)
		{
			Storage s = Storage.newStorage(fileName);

			return s.read();
		}
		
		
		/// <summary> Load entire resource file and return its content embedded into a String.
		/// This method directly use storage system to get file. It is equivalent
		/// of newResourceStorage(name).read().
		/// </summary>
		/// <param name="name">resource name
		/// </param>
		/// <returns> entire resource content embedded into a String, can be null
		/// </returns>
		public static System.String loadResource(System.String name)
		{
			// GetCallingAssembly names the assembly that called this method, so resources are
			// looked up in the caller's assembly, not this one.
			Storage s = Storage.newAssemblyResourceStorage(name, Assembly.GetCallingAssembly());
			return s.read();
		}
		
		/// <summary> Convenient method designed to get resource input stream of the
		/// calling assembly.
		/// 
		/// </summary>
		/// <param name="name">resource name
		/// </param>
		/// <returns> resource input stream, null if the resource is not found
		/// </returns>
        public static Stream getResourceStream(System.String name)
        {
            Storage s = Storage.newAssemblyResourceStorage(name, Assembly.GetCallingAssembly());
            return s.getResourceStream();
        }

        private void notImplemented()
		{
			throw new System.Exception("Operation not available on this Storage");
        }
		
		public static System.String getCurrentPath()
		{
			return Directory.GetCurrentDirectory();
		}
		
		//---------------------------------------------------------------------
		//---------- Constants
		
		/// <summary> File type. This constant is initialized to zero.</summary>
		private static int TYPE_FILE = 0;
		
		/// <summary> Resource type, initialized to 1.</summary>
		private static int TYPE_RESOURCE = 1;
		//---------------------------------------------------------------------
		//---------- Creation members
		/// <summary> Resource name. For convenient purpose resource name contains entire
		/// canonical path. It is build by parent resource name and file name.
		/// 
		/// </summary>
		/// <seealso cref="newStorageWithParent">
		/// </seealso>
		private System.String resourceName;
		
		/// <summary> Use this assembly to resolve resource name.</summary>
		private Assembly assembly;
		
		
		//---------------------------------------------------------------------
		//---------- Working members
		/// <summary> Working file. Can be file or directory.</summary>
		private FileInfo file;

		/// <summary> Class is file storage or resource file. Different operations (e. g.,
		/// list) are implemented and work accordingly.
		/// </summary>
		private int type;
		
		/// <summary> Default resource location, as a path with slashes.
		/// </summary>
		private static System.String DEFAULT_RESOURCE_LOCATION = "com/belrabex/resources/";
    }
}
