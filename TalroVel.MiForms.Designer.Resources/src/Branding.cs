/*
 * Gives public static access to the STBranding string table and to images and icons embedded in
 * this assembly, each lookup returning null when nothing matches.
 */
using System.Reflection;
using System.Resources;
using System.Drawing;
using System.IO;

namespace TalroVel.MiForms.Designer.Resources
{
	public class Branding
	{
		#region Branding
		/// <summary>
		/// Reads the same table as STBranding.ResourceManager, but through its own manager that is
		/// created once, when the class is first used.
		/// </summary>
		private static System.Resources.ResourceManager _xrm = new System.Resources.ResourceManager("TalroVel.MiForms.Designer.Resources.STBranding",Assembly.GetExecutingAssembly());
		
		public static string Get(string strLabel)
		{
			return _xrm.GetString(strLabel);
		}//End function
		
		public static Bitmap GetBitmap(string strName)
		{
			Assembly asy = Assembly.GetExecutingAssembly();
			
			// The manifest name is the namespace prefix plus strName, so strName must include the
			// file extension, e.g. "Logo.ico".
			Stream s = asy.GetManifestResourceStream("TalroVel.MiForms.Designer.Resources." + strName);
			
			if(s!=null)
			{
				return new Bitmap(s);
			}//End if
			
			return null;
		}//End function
		
		public static Icon GetIcon(string strName)
		{
			Assembly asy = Assembly.GetExecutingAssembly();
			
			Stream s = asy.GetManifestResourceStream("TalroVel.MiForms.Designer.Resources." + strName);
			
			if(s!=null)
			{
				return new Icon(s);
			}//End if
			
			return null;
		}//End function
		#endregion Branding
	}
}
