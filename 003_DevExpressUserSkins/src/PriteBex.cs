/*
 * Exposes a property that builds a new two-string array on every read.
 */
namespace DevExpress.UserSkins {
	public class PriteBex {
		public PriteBex() { }
		public string[] SkinInfo1 {
			get {
   				string[] s = new string[2];
   				s[0] = "VelviRio";
   				s[1] = "velvirio.";
   				return s;
			}
		}
	}
}
