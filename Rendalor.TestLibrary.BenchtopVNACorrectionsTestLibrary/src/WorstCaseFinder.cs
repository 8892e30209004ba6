/*
 * Finds, over a series of readings, the one farthest from the midpoint of two limits; call
 * CheckWorstCase per reading, then read the value and location properties.
 */
using System;

namespace Rendalor.TestLibrary.BenchtopVNACorrectionsTestLibrary
{
    internal class WorstCaseFinder
    {
        private double _ulc;
        private double _lcl;
        private double _middleSpec;
        private double _worstCaseValue;
        private double _worstCaseLocation;
        /// <summary>
        /// Negative infinity lets the first non-NaN reading win, even one sitting exactly at the
        /// midpoint.
        /// </summary>
        private double _worstCaseRef = Double.NegativeInfinity;

        public WorstCaseFinder(double ucl, double lcl)
        {
            _ulc = ucl;
            _lcl = lcl;
            _middleSpec = (_ulc + _lcl) / 2;
        }

        public void CheckWorstCase(double val, double location)
        {
            // With limits 10 and 2 the midpoint is 6; readings 9 and 3 both score 3, and the
            // strict comparison keeps the earlier one.
            double reference = Math.Abs(val - _middleSpec);
            if (reference > _worstCaseRef)
            {
                _worstCaseRef = reference;
                _worstCaseValue = val;
                _worstCaseLocation = location;
            }
        }

        /// <summary>
        /// Returns 0 until a reading has been checked.
        /// </summary>
        public double worstcaseValue
        {
            get { return _worstCaseValue; }
        }

        public double worstcaseLocation
        {
            get { return _worstCaseLocation; }
        }
    }
}
