/*
 * Makes twenty binding calls on the engine in a fixed order: three reserved collection-event
 * slots, then six equipment-constant slots, then eleven status-variable slots. Each call is nested
 * inside the success test of the one before it, so the chain stops at the first negative result
 * and every later binding is skipped. The one result variable carries the outcome out: on full
 * success the caller gets the last call's result, otherwise the first negative code. Apart from
 * that return value, the only output is the log line written on entry.
 */
namespace PrinoRix
{
    /// <summary>
    /// Binds the engine's reserved slots for collection events, equipment constants and status
    /// variables to the ids this equipment uses.
    /// </summary>
    class class_SetRsvdVar
    {
        /// <summary>
        /// Returns the last engine result; a negative value means the chain stopped at that call.
        /// </summary>
        public static int set_reserved_variable(formMain fm, DshEngClass.DshEngine eng_class)
        {
            // Logged before any engine call, so the entry appears even when the very first binding
            // fails.
            fm.OutLog(" * set_reserved_variable()");

            // The first call always runs, so this starting 0 is always overwritten and is never
            // what the method returns.
            int err = 0;
            // Counts the calls reached, so at the point of failure it holds the ordinal of the
            // failing call (1 for the first ceid).
            int step = 0;

            step = step + 1;
            // The first event binding takes both its slot and its id from named DV constants,
            // while the next two calls give slot numbers 1 and 2 as literals.
            err = eng_class.set_reserved_ceid(DshEngClass.DV.CEX_RSV_COMMUNICATING, DshEngClass.DV.CEX_COMMUNICATING);
            // Here only a negative result counts as failure; zero and positive values both let the
            // chain go on.
            if (err >= 0)
            {
                step = step + 1;
                // If this call returns a negative value, none of the eighteen later calls run and
                // err keeps that value; step is then 2.
                err = eng_class.set_reserved_ceid(1, 999);
                if (err >= 0)
                {
                    step = step + 1;
                    // Each call is (slot index, id): slot 2 of the reserved events is bound to id
                    // 15862.
                    err = eng_class.set_reserved_ceid(2, 15862);
                    if (err >= 0)
                    {
                        step = step + 1;
                        // The constant group starts only after all three event bindings returned
                        // zero or more. Its first two slots are named constants and slots 2
                        // through 5 follow as literals.
                        err = eng_class.set_reserved_ecid(DshEngClass.DV.ECX_RSV_MDLN, DshEngClass.DV.ECX_MDLN);
                        if (err >= 0)
                        {
                            step = step + 1;
                            err = eng_class.set_reserved_ecid(DshEngClass.DV.ECX_RSV_SOFTREV, DshEngClass.DV.ECX_SOFTREV);
                            if (err >= 0)
                            {
                                step = step + 1;
                                // The literal ids in this group are passed to the engine exactly
                                // as written.
                                err = eng_class.set_reserved_ecid(2, 512);
                                if (err >= 0)
                                {
                                    step = step + 1;
                                    err = eng_class.set_reserved_ecid(3, 513);
                                    if (err >= 0)
                                    {
                                        step = step + 1;
                                        err = eng_class.set_reserved_ecid(4, 4);
                                        if (err >= 0)
                                        {
                                            step = step + 1;
                                            err = eng_class.set_reserved_ecid(5, 7);
                                            if (err >= 0)
                                            {
                                                step = step + 1;
                                                // Status variable slots 0 through 10 are each bound
                                                // once, but not in slot order: slot 10 is bound
                                                // before 8 and 9.
                                                err = eng_class.set_reserved_svid(DshEngClass.DV.SVX_RSV_CLOCK, DshEngClass.DV.SVX_CLOCK);
                                                if (err >= 0)
                                                {
                                                    step = step + 1;
                                                    err = eng_class.set_reserved_svid(DshEngClass.DV.SVX_RSV_COMMUNICATING, DshEngClass.DV.SVX_COMMUNICATING);
                                                    if (err >= 0)
                                                    {
                                                        step = step + 1;
                                                        err = eng_class.set_reserved_svid(2, 8231);
                                                        if (err >= 0)
                                                        {
                                                            step = step + 1;
                                                            err = eng_class.set_reserved_svid(3, 8233);
                                                            if (err >= 0)
                                                            {
                                                                step = step + 1;
                                                                err = eng_class.set_reserved_svid(4, 8232);
                                                                if (err >= 0)
                                                                {
                                                                    step = step + 1;
                                                                    err = eng_class.set_reserved_svid(5, 8240);
                                                                    if (err >= 0)
                                                                    {
                                                                        step = step + 1;
                                                                        err = eng_class.set_reserved_svid(6, 8234);
                                                                        if (err >= 0)
                                                                        {
                                                                            step = step + 1;
                                                                            err = eng_class.set_reserved_svid(7, 8250);
                                                                            if (err >= 0)
                                                                            {
                                                                                step = step + 1;
                                                                                // Slot 10 is set ahead of slots 8 and 9; whether any
                                                                                // order is required is decided by the engine.
                                                                                err = eng_class.set_reserved_svid(10, 8251);
                                                                                if (err >= 0)
                                                                                {
                                                                                    step = step + 1;
                                                                                    err = eng_class.set_reserved_svid(8, 8252);
                                                                                    if (err >= 0)
                                                                                    {
                                                                                        step = step + 1;
                                                                                        // This is the last call in the chain. Whatever it
                                                                                        // returns, including a positive value, becomes the
                                                                                        // method's result when every earlier call succeeded.
                                                                                        err = eng_class.set_reserved_svid(9, 8253);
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

            // Example: if set_reserved_ecid(3, 513) returns -1, the calls after it are skipped,
            // step is 7, and -1 is returned. If all twenty calls succeed, the result is whatever
            // the svid slot 9 call returned.
            return err;
        }
    }
}
