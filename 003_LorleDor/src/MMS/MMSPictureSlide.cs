/*
 * A slide that holds one System.Drawing image, which is null until assigned.
 */
using System.Drawing;

namespace LorleDor.MMS
{
	/// <summary>
	/// Summary description for MMSPictureSlide.
	/// </summary>
	internal class MMSPictureSlide : MMSSlide
	{
		private System.Drawing.Image _slideImage = null;
		
		public MMSPictureSlide()
		{
		}

		public System.Drawing.Image SlideImage
		{
			get {return  _slideImage;}
			set {_slideImage = value;}
		}
	}
}
