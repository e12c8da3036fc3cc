namespace AltaVik.SetupFramework.GAC
{
	/// <summary>
	/// Wraps one item of the list returned by Wrapper.GetGacAssemblies, reading its fields by name.
	/// </summary>
	public class AssemInfo
	{
		private object _item;

		public AssemInfo(object fusionItem)
		{
			_item = fusionItem;
		}

		/// <summary>
		/// The assembly name without extension, as the fusion cache lists it.
		/// </summary>
		public string Name
		{
			get { return (string)Reflected.GetField(_item,"Name"); }
		}
	}
}
