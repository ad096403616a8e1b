/*
 * A slide type with a SlideVideo property typed as object; reading or writing that property throws
 * NotImplementedException.
 */
using System;

namespace LorleDor.MMS
{
    /// <summary>
    /// Summary description for MMSVideoSlide.
    /// </summary>
    internal class MMSVideoSlide : MMSSlide
    {
        public MMSVideoSlide()
        {
        }
        public object SlideVideo
        {
            get {
                throw new NotImplementedException("this has not been implemented yet");
            }
            
            set {
                throw new NotImplementedException("this has not been implemented yet");
            }
        }
    }
}
