using System;
using System.Collections.Generic;


namespace LorleDor.MMS
{
    /// <summary>
    /// Slides keep the order they were added in.
    /// </summary>
    class MMSSlides : System.Collections.Generic.List<MMSSlide>
    {
        //inherits from generic list
    }

    [Serializable()]
    class MMSSlide
    {
        /// <summary>
        /// Text that should be included in this slide
        /// </summary>
        public string SlideText { get { return _slideText; } set { _slideText = value; } }
        /// <summary>
        /// Defaults to empty rather than null, so slides without text still hold a string.
        /// </summary>
        private string _slideText = "";
    }
}
