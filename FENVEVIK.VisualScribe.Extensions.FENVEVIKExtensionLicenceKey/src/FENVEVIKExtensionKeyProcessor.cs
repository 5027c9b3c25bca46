using FENVEVIK.VisualScribe.Engine;

namespace FENVEVIK.VisualScribe.Extensions.FENVEVIKExtensionLicenceKey
{
	/// <summary>
	/// Root class for extension processors, used to process licence keys.
	/// </summary>
	public abstract class FENVEVIKExtensionKeyProcessor : LicenceKeyProcessor
	{
		private readonly byte mnProductId;

		/// <summary>
		/// Records the one-byte product identifier this processor licenses; any byte value is
		/// accepted unchanged.
		/// </summary>
		public FENVEVIKExtensionKeyProcessor(byte vnProductId)
		{
			mnProductId = vnProductId;
		}

		/// <summary>
		/// Read-only; the identifier cannot change after construction.
		/// </summary>
		public byte ProductId
		{
			get { return mnProductId; }
		}

	}
}
