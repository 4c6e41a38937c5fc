/*
 * Holds a decimal that GetNativeVariantForObject writes as a VT_CY currency variant instead of
 * VT_DECIMAL.
 */
namespace InTheHand.Runtime.InteropServices
{
    public class CurrencyWrapper
    {
        private decimal mObj;

        public CurrencyWrapper(decimal obj)
        {
            mObj = obj;
        }

        public decimal WrappedObject
        {
            get { return mObj; }
        }
    }
}
