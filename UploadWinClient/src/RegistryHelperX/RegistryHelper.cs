/*
 * Stores and reads string settings as named values in a per-user application registry subkey. The
 * section name is used unchanged as the subkey path.
 */
using System;
using System.Windows.Forms;

namespace RegistryHelperX
{
	public class RegistryHelper
	{

		static private string FormRegKey(string sSect)
		{
			return sSect;
		}

		static public void SaveSetting(string Section, string Key, string Setting)
		{
			string sRegEntry = RegistryHelper.FormRegKey(Section);
			Microsoft.Win32.RegistryKey regKey = Application.UserAppDataRegistry.CreateSubKey(sRegEntry);

			if (regKey == null)
				return;

			// If SetValue throws, nothing is written and the caller sees no error, and finally
			// still closes the key.
			try {
				regKey.SetValue(Key, Setting);
			} catch (Exception) {
				return;
			} finally {
				regKey.Close();
			}
		}

		static public string GetSetting(string Section, string Key, string Default)
		{
			if (Default == null)
				Default = "";
			string sRegEntry = RegistryHelper.FormRegKey(Section);
			Microsoft.Win32.RegistryKey regKey = Application.UserAppDataRegistry.OpenSubKey(sRegEntry);

			if ((regKey != null)) {
				// A missing value gives Default and a missing subkey also gives Default. A stored
				// non-string value, such as a DWORD, gives null.
				object o = regKey.GetValue(Key, Default);
				regKey.Close();
				if (o != null) {
					if (!(o is string))
							return null;
					return (string) o;
				}
				return null;
			} else {
				return Default;
			}
		}

	}

}
