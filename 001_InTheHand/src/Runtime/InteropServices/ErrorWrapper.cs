/*
 * Holds an error code, given directly or taken from a ComException's ErrorCode, that
 * GetNativeVariantForObject writes as VT_ERROR.
 */
namespace InTheHand.Runtime.InteropServices
{
    public class ErrorWrapper
    {
        private int mCode;

        public ErrorWrapper(int errorCode)
        {
            mCode = errorCode;
        }

        public ErrorWrapper(ComException e)
        {
            mCode = e.ErrorCode;
        }

        public int ErrorCode
        {
            get { return mCode; }
        }
    }
}
