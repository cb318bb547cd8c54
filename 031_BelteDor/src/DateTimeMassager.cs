/*
 * Formats a time as invariant "yyyy-MM-dd HH:mm:ss" and appends the test type number padded to
 * nine digits; for example, type 7 gives the suffix ".000000007".
 */
using System;
using System.Globalization;
using belmemex;
using ZenroLin;

namespace BelteDor {
    public class DateTimeMassager {
        public static String convertTestDateTime(DateTime date, BelmemexTestTypes testType) {
            try {
                String gmtt = date.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                gmtt = gmtt + "." + ((int)testType).ToString("000000000");
                return gmtt;
            } catch (Exception) {
                throw;
            }
        }
    }
}
