/*
 * Follows the same pattern as Branding, but for the STMessages string table: Get looks up a
 * message by label, and GetIcon and GetBitmap load embedded images under the same namespace
 * prefix. Each returns null when nothing matches.
 */
using System.Reflection;
using System.Resources;
using System.Drawing;
using System.IO;

namespace TalroVel.MiForms.Designer.Resources
{
	public class Messages
	{
		#region Messages
		/// <summary>
		/// This manager is separate from the one in Branding, so a label is looked up only in the
		/// STMessages table, even if the same name also exists in STBranding.
		/// </summary>
		private static System.Resources.ResourceManager _xrm = new System.Resources.ResourceManager("TalroVel.MiForms.Designer.Resources.STMessages",Assembly.GetExecutingAssembly());
		
		public static string Get(string strLabel)
		{
			return _xrm.GetString(strLabel);
		}//End function

        public static Icon GetIcon(string strName)
        {
            Assembly asy = Assembly.GetExecutingAssembly();

            Stream s = asy.GetManifestResourceStream("TalroVel.MiForms.Designer.Resources." + strName);

            if (s != null)
            {
                return new Icon(s);
            }//End if

            return null;
        }//End function

        public static Bitmap GetBitmap(string strName)
        { 
			Assembly objAsbly = Assembly.GetExecutingAssembly();
			Stream objStream =  objAsbly.GetManifestResourceStream("TalroVel.MiForms.Designer.Resources." + strName);
            // Checks for null first because GetManifestResourceStream returns null for an unknown
            // name, and new Bitmap would fail on it.
            if (objStream == null)
            {
                return null;
            }//End if
            // A Bitmap built from a stream needs that stream to stay open while the Bitmap is in
            // use.
            Bitmap oBitmap = new Bitmap(objStream);
    
            return oBitmap;
        }//End function

		#endregion Messages
	}
}
