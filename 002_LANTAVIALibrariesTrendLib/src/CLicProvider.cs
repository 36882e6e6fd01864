using System;
using System.IO;
using System.ComponentModel;
using System.Reflection;
using System.Reflection.Emit;
using System.Globalization;
using System.ComponentModel.Design;
using System.Collections;
using System.Security;
using System.Security.Permissions;
using Microsoft.Win32;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters;
using System.Runtime.Serialization.Formatters.Binary;

namespace LANTAVIA.Libraries.TrendLib
{
	public class CLicProvider : LicenseProvider
	{
		private sealed class LicensesBinder : SerializationBinder
		{
			public override Type BindToType(string assemblyName, string typeName)
			{
				if (typeName == typeof(Hashtable).FullName ||
					typeName == typeof(object[]).FullName ||
					typeName == typeof(string).FullName)
					return Type.GetType(typeName);
				throw new SerializationException("Type not allowed in license resource: " + typeName);
			}
		}

		private CLicClass GetSavedLicenseKey (Type type)
		{
			CLicClass lc=null;

			Hashtable	satelliteAssembliesEmbeddedLicenses = null;
			Assembly [] assemblies = AppDomain.CurrentDomain.GetAssemblies ();
			string outputFileName="";

			foreach (Assembly asm in assemblies)
			{
				if (asm is AssemblyBuilder)
					continue;

				try
				{
					outputFileName = GetLocalPath (asm.EscapedCodeBase);
					outputFileName = new FileInfo (outputFileName).Name;

					Stream s = asm.GetManifestResourceStream (outputFileName+"licenses");

					// The assmelby object is a satellite assembly, find the license in the main assembly with a nonculture-specific name.
					if (s == null){
						s = GetManifestResourceStream (asm, outputFileName+".licenses");
					}

					if (s != null)
					{
						satelliteAssembliesEmbeddedLicenses = Deserialize (s, outputFileName.ToUpper(CultureInfo.InvariantCulture));
						s.Close ();
						s = null;

						string key = (string) satelliteAssembliesEmbeddedLicenses [type.AssemblyQualifiedName];							
						if (key != null)
						{
							// found the embedded license key
							lc = CLicClass.Exemplar();

							if (lc.CheckLicenseData(key, ""))
							{
								return lc;
							}
						}
					}
				}
				catch (Exception e)
				{
					Console.WriteLine ("The process failed: {0}", e.ToString());
				}
			}

			return null;
		}
		private string GetLocalPath (string fileName)
		{
			Uri uri = new Uri (fileName, true);
			return uri.LocalPath + uri.Fragment;
		}
		private Stream GetManifestResourceStream (Assembly satellite, string name)
		{
			CompareInfo ci = CultureInfo.InvariantCulture.CompareInfo;

			foreach (string existingName in satellite.GetManifestResourceNames ())
			{
				if (ci.Compare (existingName, name, CompareOptions.IgnoreCase) == 0)
				{
					name = existingName;
					break;
				}
			}
			return satellite.GetManifestResourceStream (name);
		}
		private Hashtable Deserialize (Stream stream, string embeddedLicenseName)
		{
			object embeddedLicenses;
			IFormatter formatter = new BinaryFormatter();
			formatter.Binder = new LicensesBinder();
			// We have to use demanding scope, because the default binder checks with the AppDomain as well (which requires unmanaged code permission).
			new SecurityPermission (SecurityPermissionFlag.SerializationFormatter).PermitOnly ();
			((SecurityPermission)new SecurityPermission (SecurityPermissionFlag.SerializationFormatter)).Assert ();
			try
			{
				embeddedLicenses = formatter.Deserialize (stream);
			}
			finally
			{
				CodeAccessPermission.RevertAssert ();
				CodeAccessPermission.RevertPermitOnly ();
			}

			if (embeddedLicenses is object[])
			{
				object[]    es = (object[])embeddedLicenses;
				if (es[0] is string && (string)es[0] == embeddedLicenseName)
				{
					return ((Hashtable)es[1]);
				}
			}
			return null;
		}
		public License GetLicenseX (LicenseContext context, Type type, Object instance, bool allowExceptions)
		{
			CLicClass lc = null;

			if (context != null)
			{
				// the license could have been created via LicenseManager.CreateWithContext
				// this means that we don't need to go through the LicenseContext to get
				// the saved license...
				// so check first if the lic was created using this mechanism...
				if (lc != null)
					return lc;

				// the next thing we need to do is check what context we are in, design-time
				// or runtime. at runtime, we need to use the saved license key, at design-time
				// we don't.
				if (context.UsageMode == LicenseUsageMode.Runtime)
				{
					// see if the license context contains one
					string savedKey = context.GetSavedLicenseKey(type, null);
					if (savedKey == null)
					{
						// we didn't find a saved license for this type, so check
						// the globally-stored license keys...
						CLicClass cll = GetSavedLicenseKey(type);
						if (cll != null)
							savedKey = cll.LicenseKey;
					}
					if (savedKey != null)
					{
						lc = CLicClass.Exemplar();
						lc.CheckLicenseData(savedKey, "");
					}
				}

				if (lc == null)
				{
					// no license yet, so we should look for a .lic file.
					// first find the assembly path
					string assemblyPath = null;
					if (context != null)
					{
						// this is the preferred way of getting the path (VS.NET should provide a resolution service)
						ITypeResolutionService rs = (ITypeResolutionService)context.GetService(typeof(ITypeResolutionService));
						if (rs != null)
							assemblyPath = rs.GetPathOfAssembly(type.Assembly.GetName());
					}
					// back-up since the design-time doesn't provide a resolution service
					if (assemblyPath == null)
						assemblyPath = type.Module.FullyQualifiedName;

					string path = Path.GetDirectoryName(assemblyPath);
					string licPath = path + "\\" + type.Name + ".lic";
					lc = CLicClass.Exemplar();

					if (lc != null)
					{
						lc.ClearLastError();
						// try to open the lic file
						if (lc.CheckLicenseFile(licPath, ""))
						{
							// ok, found it. 
							// and save the license key
							context.SetSavedLicenseKey(type, lc.LicenseKey);
						}
						else
						{
							// didn't find the lic, so look for an embedded license
							lc.ClearLastError();
							CLicClass cl = GetSavedLicenseKey(type);
							if (cl != null)
							{
								string key = cl.LicenseKey;
								if (key != null)
								{
									lc = CLicClass.Exemplar();
									lc.CheckLicenseData(key, "");
								}
							}
						}
					}
					else
					{
						CLicClass cl = GetSavedLicenseKey(type);
						if (cl != null)
						{
							string key = cl.LicenseKey;
							if (key != null)
							{
								lc = CLicClass.Exemplar();
								lc.CheckLicenseData(key, "");
							}
						}
					}
				}
			}
			return lc;
		}
		private string GetDynamicLicense()
		{
			foreach (Assembly satelliteAssembly in AppDomain.CurrentDomain.GetAssemblies())
			{
				if (satelliteAssembly is AssemblyBuilder)
					continue;

				try
				{
					AssemblyName asmName = new AssemblyName(satelliteAssembly.FullName);
					// Get the name of the assembly
					String assemblyName = asmName.Name;

					Stream s = satelliteAssembly.GetManifestResourceStream(assemblyName + ".TrendViewer.licenses");

					if (s != null)
					{
						StreamReader sr = new StreamReader(s);
						string str = sr.ReadToEnd();
						sr.Dispose();
						s.Close();

						if (str != null)
						{
							return str;
						}
					}
				}
				catch (Exception e)
				{
					Console.WriteLine ("The process failed: {0}", e.ToString());
				}
			}

			return string.Empty;
		}
		private string GetLicenseFile(LicenseContext context, Type type)
		{
			Assembly asm = type.Assembly;	// asm file of our TrendViewer control
			AssemblyName asm_name = new AssemblyName(asm.FullName);
			string asm_path = asm.Location;
			ITypeResolutionService rs = (ITypeResolutionService)context.GetService(typeof(ITypeResolutionService));
			if (rs != null)
			{
				asm_path = rs.GetPathOfAssembly(asm.GetName());
				if (!string.IsNullOrEmpty(asm_path))
				{
					asm_path = Path.ChangeExtension(asm_path, ".lic");
					if (File.Exists(asm_path)) return asm_path;
				}
			}
			RegistryKey ObjKey;
								// Registry entry for the TrendViewer control under HKEY_CLASSES_ROOT
			ObjKey = Registry.ClassesRoot.OpenSubKey(String.Format("{0}\\CLSID", type.FullName));
			if (ObjKey != null)
			{
				ObjKey = Registry.ClassesRoot.OpenSubKey(String.Format(@"CLSID\{0}\InprocServer32\{1}", ObjKey.GetValue(null), asm_name.Version));
				string path = string.Empty;
				if (ObjKey != null) path = (string)ObjKey.GetValue("CodeBase");
				if (path != null) asm_path = path.Replace("file:///", "");
			}
			//complete the dll filename by replacing the dll ext with lic
			return Path.ChangeExtension(asm_path, ".lic");
		}
		public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
		{
			CLicClass lc = CLicClass.Exemplar();
			lc.ClearLastError();

			if (context.UsageMode == LicenseUsageMode.Designtime)
			{
				String licPath = GetLicenseFile(context, type);
				if (lc.CheckLicenseFile(licPath, ""))
				{
					context.SetSavedLicenseKey(type, lc.LicenseKey);
				}
				return lc;
			}
			else if (context.UsageMode == LicenseUsageMode.Runtime)
			{
				// Get the runtime license key from the LicenseContext and decoded it
				String strSavedKey = (String)context.GetSavedLicenseKey(type, null);
				if (strSavedKey == null) strSavedKey = string.Empty;
				lc.CheckLicenseData(strSavedKey, string.Empty);
			}

			return lc;
		}
	}
}
