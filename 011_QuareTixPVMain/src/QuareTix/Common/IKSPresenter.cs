/*
 * Declares a presenter that owns an IFormReg view and offers BuyNow, REG and SHD actions.
 */
namespace QuareTix.Common
{
	public interface IKSPresenter
	{
		IFormReg View
		{
			get;
			set;
		}

		void BuyNow();

		void REG();

		void SHD();
	}
}
