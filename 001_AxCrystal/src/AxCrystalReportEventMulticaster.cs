namespace AxCrystal 
{

	/// <summary>
	/// This class is the 'multicast' version of the CrystalReportEvents class.
	/// </summary>
	public class AxCrystalReportEventMulticaster : Crystal.CrystalReportEvents {
		/// <summary>
		/// Owning wrapper control; this sink keeps a reference so received control events can reach
		/// it.
		/// </summary>
		AxCrystalReport parent;
		/// <summary>
		///  Constructor takes the owning control.
		/// </summary>
		public AxCrystalReportEventMulticaster(AxCrystalReport parent) {
			this.parent = parent;
		}
	}

}
