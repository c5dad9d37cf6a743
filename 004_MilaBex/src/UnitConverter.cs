/*
 * Converts lengths between millimetres, centimetres, inches and feet through static SourceType and
 * TargetType settings that all callers share. Each unit has a factor in millimetres. ConvertTo
 * multiplies by the source factor and divides by the target factor, and ConvertFrom does the
 * reverse. Fraction and the string helpers build on ConvertTo, so SetConversationTypes should run
 * before them.
 */
using System;

namespace MilaBex
{
    public static class UnitConverter
    {
        /// <summary>
        /// Powers of two that Fraction tries as denominators for the part left after whole inches.
        /// </summary>
        private static int[] _denom = { 2, 4, 8, 16, 32, 64 };

        public static UnitType SourceType;
        public static UnitType TargetType;

        public static string TargetUnit 
        { 
            get 
            { 
                switch (TargetType)
                {
                    case UnitType.Mm:
                        return "mm";
                    case UnitType.Cm:
                        return "cm";
                    case UnitType.In:
                        return "in";
                    case UnitType.Ft:
                        return "ft";
                    default:
                        return "??";
                } 
            } 
        }

        public static string TargetFormat
        {
            get
            {
                // Millimetres show at most one decimal place. The other units always show two.
                return TargetType == UnitType.Mm ? "0.#" : "0.00";
            }
        }


        public static void SetConversationTypes(UnitType source, UnitType target)
        {
            SourceType = source;
            TargetType = target;
        }

        public static double GetFactor(UnitType unit)
        {
            switch (unit)
            {
                case UnitType.Mm: return 1;
                case UnitType.Cm: return 10;
                case UnitType.In: return 25.4;
                case UnitType.Ft: return 25.4 * 12;
                // An unknown unit falls back to the millimetre factor.
                default: return 1;
            }
        }

        public static double ConvertTo(double source)
        {
            // For example, 2 with source In and target Mm gives 2 * 25.4 / 1 = 50.8.
            return source * GetFactor(SourceType) / GetFactor(TargetType);
        }

        public static string ConvertToString(double source)
        {
            return ConvertTo(source).ToString(TargetFormat);
        }


        public static double ConvertFrom(double source)
        {
            return source * GetFactor(TargetType) / GetFactor(SourceType);
        }

        public static string Fraction(double source)
        {
            // Holds the value in TargetType. The split by 12 treats it as inches.
            double converted = UnitConverter.ConvertTo(source);

            // Both casts truncate. For 30.3 this gives ft = 2, inch = 6 and fraction ≈ 0.3.
            int ft = (int)(converted / 12);
            int inch = (int)(converted - (ft * 12));
            double fraction = converted - (12 * ft) - inch;

            int numer = 0;
            int candidate;
            double mistake;
            // The fraction lies below 1 for non-negative input, so a starting error of 100 ensures
            // the first denominator is accepted. A later denominator replaces it only when its
            // error is strictly smaller.
            double prevMistake = 100;
            foreach (int d in _denom)
            {
                // For fraction 0.3 the best candidate is 19/64, which has an error of about 0.003.
                // Only numer is kept, and it only decides whether the thou part is printed when
                // inch > 0. A fraction below 1/128 rounds to 0 for every denominator, which leaves
                // numer at 0.
                candidate = (int)Math.Round(fraction * d);
                mistake = Math.Abs(fraction - ((double)candidate / d));
                if (prevMistake > mistake)
                {
                    numer = candidate;
                    prevMistake = mistake;
                }
            }

            string s = string.Empty;
            if (ft > 0)
            {
                s = string.Format("{0}' ", ft);
            }
            if (inch > 0)
            {
                s = string.Format("{0}{1}\"", s, inch);
                if (numer > 0)
                {
                    // 30.3 produces "2' 6\" 300thou".
                    s = string.Format("{0} {1:0}thou", s, fraction * 1000);
                }
            }
            else
            {
                s = string.Format("{0}{1:0}thou", s, fraction * 1000);
            }
            return s;
        }

        public static string FormatTo(double source)
        {
            return string.Format("{0} {1}", ConvertTo(source).ToString(TargetFormat), TargetUnit);
        }


    }
}
