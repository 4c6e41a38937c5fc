/*
 * Holds a ComObject and hands it back unchanged as an object.
 */
namespace InTheHand.Runtime.InteropServices
{
    public class UnknownWrapper
    {
        public UnknownWrapper(ComObject obj)
        {
            this.mObj = obj;
        }

        public object WrappedObject
        {
            get
            {
                return this.mObj;
            }
        }

        private ComObject mObj;
    }
}
