/*
 * Prices warrants and options with a Black-Scholes model, computes premium, gearing, moneyness and
 * time-to-expiry figures, and returns most results as formatted strings. BSWPM (behind
 * GetBlackSholes) and BSOPM (behind GetBlackSholesC) build d1 and d2 and look up cumulative
 * probabilities through NormDist, which reads the ModuleZ.z table loaded by the constructor. Each
 * pricing call also stores N(d1) in the public field Nd1, so GetDelta and GerDeltaElasticity
 * report values from the most recent pricing call and should be called after it.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace TorneRel.Libraries.Warrant
{
    public class libWarrant
    {
        /// <summary>
        /// N(d1) from the last BSWPM or BSOPM run; for a put it holds N(-d1). It stays 0 until a
        /// pricing method runs.
        /// </summary>
        public double Nd1;

        /// <summary>
        /// Counts whole days from the server date to the expiry date, with expiry's time of day
        /// dropped through the yyyy-MM-dd round trip, then divides by 365 and rounds to two places;
        /// for example, 73 days gives 0.2.
        /// </summary>
        public object GetPeriodYears(string DateTimeServer, string ExpireDate)
        {
            return Math.Round(DateAndTime.DateDiff(DateInterval.Day, Conversions.ToDate(DateTimeServer), Conversions.ToDate(Conversions.ToDate(ExpireDate).ToString("yyyy-MM-dd")), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) / (365d), 2);
        }
        /// <summary>
        /// Converts the string inputs and narrows the strike to float for BSWPM, then formats the
        /// warrant value with four decimals and a leading zero.
        /// </summary>
        public object GetBlackSholes(float StrS, double StrK, string RiskFreeRate, string DividentYield, float Ssq, float Period, string NoWarrant, double Nu, string ConversionRatio)
        {
            return Strings.FormatNumber(BSWPM(StrS, (float)StrK, Conversions.ToSingle(RiskFreeRate), DividentYield, Ssq, Period, Conversions.ToDouble(NoWarrant), Nu, Conversions.ToSingle(ConversionRatio)), 4, TriState.True, TriState.UseDefault, TriState.UseDefault);
        }

        /// <summary>
        /// Passes every input to BSOPM as a string; the Type argument selects call or put there.
        /// </summary>
        public object GetBlackSholesC(float StrS, double StrK, string RiskFreeRate, string DividentYield, float Ssq, float Period, string Type)
        {
            return Strings.FormatNumber(BSOPM(Conversions.ToString(StrS), Conversions.ToString(StrK), RiskFreeRate, DividentYield, Conversions.ToString(Ssq), Conversions.ToString(Period), Type), 4, TriState.True, TriState.UseDefault, TriState.UseDefault);
        }

        /// <summary>
        /// Inputs that fail IsNumeric stay 0. For example, warrant 0.5, ratio 2, strike 10 and
        /// stock 10 give (0.25 + 10) / 10 - 1 = 0.025, returned as "2.50".
        /// </summary>
        public object GetAllInPremium(string StrW, string ConversionRatio, decimal StrK, decimal StrS)
        {
            decimal premium;
            decimal warrantPerShare = default(decimal);
            decimal breakEven = default(decimal);
            decimal breakEvenRatio = default(decimal);
            decimal ratioLessOne = default(decimal);
            string result = "0";
            decimal conversion;
            decimal warrant;
            decimal exercise;
            decimal stock;
            warrant = default(decimal);
            conversion = default(decimal);
            exercise = default(decimal);
            stock = default(decimal);
            premium = default(decimal);

            if (Information.IsNumeric(ConversionRatio))
            {
                conversion = Conversions.ToDecimal(ConversionRatio);
            }
            if (Information.IsNumeric(StrW))
            {
                warrant = Conversions.ToDecimal(StrW);
            }
            if (Information.IsNumeric(StrK))
            {
                exercise = StrK;
            }
            if (Information.IsNumeric(StrS))
            {
                stock = StrS;
            }
            // This double form of the same formula is only a check: a zero conversion ratio or
            // stock price makes it infinite or NaN, HasValue rejects it, and the premium stays 0.
            double gateValue = (((Convert.ToDouble(warrant) / Convert.ToDouble(conversion) + Convert.ToDouble(StrK)) / Convert.ToDouble(StrS)) - 1d) * 100d;
            if (HasValue(gateValue))
            {
                if (warrant != 0 && conversion != 0)
                {
                    warrantPerShare = warrant / conversion;
                }
                breakEven = warrantPerShare + exercise;
                if (stock != 0 && breakEven != 0)
                {
                    breakEvenRatio = breakEven / stock;
                }
                ratioLessOne = breakEvenRatio - 1;
                premium = ratioLessOne * 100;
            }
            result = Strings.FormatNumber(premium, 2, TriState.True, TriState.UseDefault, TriState.UseDefault);
            return result;
        }

        /// <summary>
        /// Percentage by which the market warrant price differs from the model value; for example,
        /// 1.10 against 1.00 gives "10.00".
        /// </summary>
        public object GetPremiumOnBS(string StrW, double BS)
        {
            return Strings.FormatNumber(((Conversions.ToDouble(StrW) - BS) / BS) * 100d, 2, TriState.True, TriState.UseDefault, TriState.UseDefault);
        }

        /// <summary>
        /// Stock price per unit of warrant price, scaled by the conversion ratio; stock 20, warrant
        /// 2 and ratio 0.5 give 5. The result is an unformatted double.
        /// </summary>
        public object GerGearingRatio(double StrS, string StrW, string ConversionRatio)
        {
            return StrS / Conversions.ToDouble(StrW) * Conversions.ToDouble(ConversionRatio);
        }

        public object GetDelta()
        {
            return Strings.Format(Nd1, "0.0000");
        }

        /// <summary>
        /// Multiplies the gearing by the Nd1 left by the last pricing call.
        /// </summary>
        public object GerDeltaElasticity(string GearingRatio)
        {
            return Conversions.ToDouble(GearingRatio) * Nd1;
        }

        /// <summary>
        /// Only an exact, case-sensitive "P" is a put; any other value is treated as a call. The
        /// stock price is first rounded to two decimals, so a put with strike 10, stock 9.456 and
        /// ratio 2 gives (10 - 9.46) * 2 = 1.08.
        /// </summary>
        public object GetInOutMoney(double LastStkPrice, double ExcercisePrice, double ConversionRatio, string OptionsType)
        {
            if (Operators.CompareString(OptionsType, "P", false) == 0)
            {
                LastStkPrice = Conversions.ToDouble(Strings.Format(LastStkPrice, "0.00"));
                return (ExcercisePrice - LastStkPrice) * ConversionRatio;
            }
            else
            {
                LastStkPrice = Conversions.ToDouble(Strings.Format(LastStkPrice, "0.00"));
                return (LastStkPrice - ExcercisePrice) * ConversionRatio;
            }
        }

        /// <summary>
        /// Rates and dividend yield arrive as percentages. Ssq enters as a variance: d1 uses Ssq /
        /// 2 and the volatility term is the square root of Ssq * TimeL.
        /// </summary>
        private double BSWPM(float S, float k, float rf, string _Q, float Ssq, float TimeL, double Nw, double Nu, float Rto)
        {
            double BSWPM;
            try
            {
                // Black Scholes Warrant Pricing Model
                double d1 = 0d;
                double d2 = 0d;
                double logRatio = 0d;
                double adjustedPrice;
                double coefficient;
                double dilution = 0d;
                double warrantValue = 0d;
                double previousValue = 0d;
                double sharesPerRatio;
                double totalCount;
                double nd1Value = 0d;
                double nd2Value = 0d;
                int iteration;
                double rate;
                float dividendYield;

                adjustedPrice = 0d;
                iteration = 0;
                dividendYield = Conversions.ToSingle(_Q);
                rate = rf / 100f;
                dividendYield = dividendYield / 100f;
                totalCount = 0d;
                sharesPerRatio = 0d;
                coefficient = 0d;
                // Dilution coefficient Nu / (Nu / Rto + Nw); for example, Nu 900, Rto 3 and Nw 300
                // give 900 / 600 = 1.5. A zero Nu or zero total leaves it 0, so the price becomes
                // 0.
                if ((Nu != 0) && (Rto != 0))
                {
                    sharesPerRatio = Nu / Rto;
                }
                totalCount = sharesPerRatio + Nw;
                if ((Nu != 0) && (totalCount != 0))
                {
                    coefficient = Nu / totalCount; // Coefficient
                }
                dilution = coefficient;
                warrantValue = 0d;
                iteration = 1;
                // Fixed-point iteration: each pass adds the previous warrant value, spread over
                // Nu, to the stock price. The first pass uses the plain price S.
                do
                {
                    previousValue = warrantValue;
                    if (Nu == 0)
                    {
                        Nu = 1;
                    }
                    adjustedPrice = (S * Nu + previousValue * Nw) / Nu;
                    logRatio = Math.Log(adjustedPrice / k);
                    d1 = (logRatio + (rate - dividendYield + Ssq / 2f) * TimeL) / Math.Pow(Ssq * TimeL, 0.5);
                    d2 = d1 - Math.Pow(Ssq * TimeL, 0.5);
                    nd1Value = NormDist(d1, 0, 1);
                    // Global Nd1
                    Nd1 = nd1Value;
                    nd2Value = NormDist(d2, 0, 1);
                    warrantValue = dilution * (adjustedPrice * nd1Value / Math.Exp((double)dividendYield * (double)TimeL) - k * nd2Value / Math.Exp(rate * TimeL));
                    // Stops once two successive values differ by less than 0.25, or after 100
                    // passes, returning the last value either way.
                    if (warrantValue > previousValue - 0.25d & warrantValue < previousValue + 0.25d)
                    {
                        break;
                    }
                    iteration = iteration + 1;
                }
                while (iteration <= 100);
                BSWPM = warrantValue;
            }
            catch (Exception ex)
            {
                // The original error is only recorded through ProjectData; callers receive a new
                // Exception with no message or inner exception.
                ProjectData.SetProjectError(ex);
                throw new Exception();
            }

            return BSWPM;
        }

        /// <summary>
        /// Unlike rf, Q is used as given rather than divided by 100. OpType is upper-cased, so "c"
        /// or "C" prices a call and anything else a put.
        /// </summary>
        private double BSOPM(string S, string k, string rf, string Q, string Ssq, string TimeL, string OpType)
        {
            double nd2 = 0d;
            double optionValue;
            try
            {
                double d1, d2, logRatio, nd1;
                double rate = Conversions.ToDouble(rf) / 100d;
                logRatio = Math.Log(Conversions.ToDouble(S) / Conversions.ToDouble(k));
                d1 = (logRatio + ((rate - Conversions.ToDouble(Q)) + (Conversions.ToDouble(Ssq) / 2d)) * Conversions.ToDouble(TimeL)) / Math.Pow(Conversions.ToDouble(Ssq) * Conversions.ToDouble(TimeL), 0.5);
                d2 = d1 - Math.Sqrt(Conversions.ToDouble(Ssq) * Conversions.ToDouble(TimeL));
                if (Operators.CompareString(Strings.UCase(OpType), "C", false) == 0)
                {
                    nd1 = NormDist(d1, 0, 1);
                    // Global Nd1
                    Nd1 = nd1;
                    nd2 = NormDist(d2, 0, 1);
                    optionValue = Conversions.ToDouble(S) * nd1 / Math.Exp(Conversions.ToDouble(Q) * Conversions.ToDouble(TimeL)) - Conversions.ToDouble(k) * nd2 / Math.Exp(rate * Conversions.ToDouble(TimeL));
                }
                else
                {
                    // For puts, Nd1 holds N(-d1) and nd2 holds N(-d2). The put value therefore
                    // pairs nd2 with the strike and nd1 with the stock.
                    nd1 = NormDist((d1 * -1), 0, 1);
                    // Global Nd1
                    Nd1 = nd1;
                    nd2 = NormDist((d2 * -1), 0, 1);
                    optionValue = Conversions.ToDouble(k) * nd2 / Math.Exp(rate * Conversions.ToDouble(TimeL)) - Conversions.ToDouble(S) * nd1 / Math.Exp(Conversions.ToDouble(Q) * Conversions.ToDouble(TimeL));
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                throw new Exception();
            }

            return optionValue;
        }

        /// <summary>
        /// Standard normal lookup: the value is standardised, clamped to 0 or 1 beyond ±3.09, and
        /// otherwise taken from ModuleZ.z by hundredths of its magnitude.
        /// </summary>
        public double NormDist(double dblX, double dblMean, double dblStDev)
        {
            // Compute scaled value
            double scaled;
            int index;
            double probability;
            try
            {
                scaled = (dblX - dblMean) / dblStDev;

                if (scaled < -3.09d)
                {
                    probability = 0d;
                }
                else if (scaled > 3.09d)
                {
                    probability = 1d;
                }
                else
                {
                    double absScaled = 0d;
                    if (HasValue(scaled))
                    {
                        absScaled = Math.Abs(scaled);
                    }
                    // For example, a scaled value of -1.234 rounds to 1.23 and gives index 123;
                    // the clamp keeps the index within 0 to 309.
                    index = checked((int)Math.Round(Math.Round(absScaled, 2) * 100d));
                    // The table entry is added above the mean and subtracted below it, and exactly
                    // at the mean the result is 0.5.
                    if (dblX > dblMean)
                    {
                        probability = 0.5d + ModuleZ.z[index];
                    }
                    else if (dblX < dblMean)
                    {
                        probability = 0.5d - ModuleZ.z[index];
                    }
                    else
                    {
                        probability = 0.5;
                    }
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                throw new Exception();
            }
            return probability;
        }
        /// <summary>
        /// False for NaN and for positive or negative infinity.
        /// </summary>
        private bool HasValue(double dblValue)
        {
            if (Double.IsNaN(dblValue) | Double.IsInfinity(dblValue))
            {
                return false;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// Loads the lookup table that NormDist reads, so pricing works only on instances built
        /// through this constructor.
        /// </summary>
        public libWarrant()
        {
            ModuleZ.InitZ();
        }
    }
}
