/*
 * Holds a ComObject so that GetNativeVariantForObject writes its Handle as a VT_DISPATCH variant.
 */
namespace InTheHand.Runtime.InteropServices
{
    public class DispatchWrapper
    {
        private ComObject mObj;

        public DispatchWrapper(ComObject obj)
        {
            mObj = obj;
        }

        public object WrappedObject
        {
            get { return mObj; }
        }
    }
}
