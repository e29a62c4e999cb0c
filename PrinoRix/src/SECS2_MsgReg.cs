/*
 * Registers a fixed set of SECS-II primary messages with an engine object through set_pri_msg,
 * each given as a stream number and a function number. Registration stops at the first call that
 * returns nonzero, and that code is passed back. The static overload takes the engine as an
 * argument and walks 33 pairs, mostly grouped by stream. The instance overload walks only S7F3 and
 * S10F3 and uses the public eng_class field, which the constructor leaves unset, so a caller must
 * assign it first. Both overloads return zero only when every call in their list returned zero.
 */
using System.Windows.Forms;

namespace PrinoRix
{
    public class SECS2_MsgReg
    {
        /// <summary>
        /// Each set_pri_msg call sits inside the if that tests the previous result, so a call runs
        /// only when every earlier call returned zero. That leaves err as zero or as the code of
        /// the first failing pair. For example, if (2, 45) returns 5, then (1, 15), (1, 17) and (2,
        /// 41) have already run, nothing from (2, 49) onward is tried, and 5 is returned. This
        /// method does not undo the calls that already ran.
        /// </summary>
        static public int set_SECS2_msg(formMain fm, DshEngClass.DshEngine eng_class)
        {
            // The first if always assigns err, so this starting value is never the one returned.
            int err = 0;

            /***** ENG-1 *****/
            if ((err = eng_class.set_pri_msg(1, 15)) == 0)
            {
                // Pairs are read as (stream, function), so this is S1F17. The ENG-n label above
                // each group matches the stream number of the pairs beneath it.
                if ((err = eng_class.set_pri_msg(1, 17)) == 0)
                {
                    /***** ENG-2 *****/
                    if ((err = eng_class.set_pri_msg(2, 41)) == 0)
                    {
                        // S2F23 and S2F43 from the same stream are not part of this group; they
                        // are registered separately at the end of the chain.
                        if ((err = eng_class.set_pri_msg(2, 45)) == 0)
                        {
                            if ((err = eng_class.set_pri_msg(2, 49)) == 0)
                            {
                                /***** ENG-3 *****/
                                if ((err = eng_class.set_pri_msg(3, 17)) == 0)
                                {
                                    if ((err = eng_class.set_pri_msg(3, 23)) == 0)
                                    {
                                        if ((err = eng_class.set_pri_msg(3, 25)) == 0)
                                        {
                                            if ((err = eng_class.set_pri_msg(3, 27)) == 0)
                                            {
                                                if ((err = eng_class.set_pri_msg(3, 35)) == 0)
                                                {
                                                    /***** ENG-10 *****/
                                                    if ((err = eng_class.set_pri_msg(10, 3)) == 0)
                                                    {
                                                        // The instance overload also registers (10, 3) and
                                                        // (7, 3), so calling both overloads on one engine
                                                        // passes those pairs to set_pri_msg twice. How a
                                                        // repeated pair is treated is decided inside
                                                        // set_pri_msg.
                                                        if ((err = eng_class.set_pri_msg(10, 5)) == 0)
                                                        {
                                                            /***** ENG-14 *****/
                                                            if ((err = eng_class.set_pri_msg(14, 9)) == 0)
                                                            {
                                                                if ((err = eng_class.set_pri_msg(14, 11)) == 0)
                                                                {
											                        if((err = eng_class.set_pri_msg(14, 19)) == 0)
                                                                    {
                                                                        /***** ENG-16 *****/
                                                                        if((err = eng_class.set_pri_msg(16, 5)) == 0)
                                                                        {
                                                                            if ((err = eng_class.set_pri_msg(16, 11)) == 0)
                                                                            {
                                                                                if ((err = eng_class.set_pri_msg(16, 15)) == 0)
                                                                                {
                                                                                    if ((err = eng_class.set_pri_msg(16, 17)) == 0)
                                                                                    {
                                                                                        if ((err = eng_class.set_pri_msg(16, 27)) == 0)
                                                                                        {
                                                                                            /***** ENG-7 *****/
                                                                                            if ((err = eng_class.set_pri_msg(7, 27)) == 0)
                                                                                            {
                                                                                                // Within stream 7 the order is 27, 29, then 1, 3, 5
                                                                                                // and 23, and S7F25 is left for the tail. Only the
                                                                                                // first failure is reported, so changing this order
                                                                                                // changes which pair a failing run returns and which
                                                                                                // later pairs are skipped.
                                                                                                if ((err = eng_class.set_pri_msg(7, 29)) == 0)
                                                                                                {
                                                                                                    if ((err = eng_class.set_pri_msg(7, 1)) == 0)
                                                                                                    {
                                                                                                        if ((err = eng_class.set_pri_msg(7, 3)) == 0)
                                                                                                        {
                                                                                                            if ((err = eng_class.set_pri_msg(7, 5)) == 0)
                                                                                                            {
                                                                                                                if ((err = eng_class.set_pri_msg(7, 23)) == 0)
                                                                                                                {
                                                                                                                    /***** ENG-15 *****/
                                                                                                                    if ((err = eng_class.set_pri_msg(15, 3)) == 0)
                                                                                                                    {
                                                                                                                        if ((err = eng_class.set_pri_msg(15, 5)) == 0)
                                                                                                                        {
                                                                                                                            // This is the last pair in the braced chain; the
                                                                                                                            // four trailing registrations run only if S15F13
                                                                                                                            // returns zero.
                                                                                                                            if ((err = eng_class.set_pri_msg(15, 13)) == 0)
                                                                                                                            {
                                                                                                                                // S2F23, S2F43, S7F25 and S15F17 have handlers in poll as well.
                                                                                                                                if ((err = eng_class.set_pri_msg(2, 23)) == 0)
                                                                                                                                    if ((err = eng_class.set_pri_msg(2, 43)) == 0)
                                                                                                                                        if ((err = eng_class.set_pri_msg(7, 25)) == 0)
                                                                                                                                            err = eng_class.set_pri_msg(15, 17);
                                                                                                                            }
                                                                                                                        }
                                                                                                                    }
                                                                                                                }
                                                                                                            }
                                                                                                        }
                                                                                                    }
                                                                                                }
                                                                                            }
                                                                                        }
                                                                                    }
                                                                                }
                                                                            }
                                                                        }
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Zero means all 33 calls succeeded. Otherwise this is the nonzero code of the first
            // failure, which can come from the final S15F17 call because its result is assigned to
            // err rather than tested.
            return err;
        }

        /// <summary>
        /// Engine used by the instance overload. Nothing in this class assigns it, so it must be
        /// set from outside before set_SECS2_msg() is called; otherwise that call dereferences
        /// null.
        /// </summary>
        public DshEngClass.DshEngine eng_class;
        /// <summary>
        /// Performs no setup, so eng_class is still null after construction.
        /// </summary>
        public SECS2_MsgReg()
        {
            //! @fn SECS2_MsgReg
            //! @brief SECS2_MsgReg class



        }

        /// <summary>
        /// Registers S7F3 and then S10F3 on eng_class and returns the first nonzero code. If S7F3
        /// fails, S10F3 is not attempted.
        /// </summary>
        public int set_SECS2_msg()
        {
            //! @fn set_SECS2_msg
            //! @param none
            //! @return if Zero, OK otherwise NG

            int ret = 0;

            // A single pass through do-while(false): each break leaves the block with ret holding
            // the failing code and goes straight to the return. A further pair can be added as
            // another if-break line inside it.
            do
            {
                // Primary msg
                if ((ret = eng_class.set_pri_msg(7, 3)) != 0) break;  // S7F3
                if ((ret = eng_class.set_pri_msg(10, 3)) != 0) break; // S10F3

            } while (false);

            return ret;

        }
    }
}
