/*
 * Exposes marker search, marker placement and multi-source settings of an instrument session as
 * instance methods that each make one native call. Every method follows the same path: it puts the
 * instance's _handle field in front of its own arguments, calls the PInvoke function of the same
 * name, passes the resulting integer status and the handle to PInvoke.TestForError, and returns
 * that status. Out parameters are written by the native call and handed straight back to the
 * caller. No argument or result is checked, converted or cached in managed code. The only state
 * these methods share is _handle, which they read and never assign, so any ordering between calls
 * is left to the native layer and the instrument.
 */
using System;

namespace InstrumentDrivers
{
    // Actual wrapper class
    public partial class nornelia : IDisposable
    {
        /// <summary>
        /// Reads an integer state for the given channel: the native function writes State through
        /// the out argument, and the method's own return value is the status code, not the state.
        /// For example, GetMarkerSearchNotChState(1, out s) leaves the value from channel 1 in s
        /// and returns the status that TestForError has already received.
        /// </summary>
        public int GetMarkerSearchNotChState(int Channel, out int State)
        {
            // _handle goes first in every PInvoke call in this class, so all these methods act on
            // whatever session that one field refers to.
            int returnValue = PInvoke.GetMarkerSearchNotChState(_handle, Channel, out State);
            // TestForError runs before the return, so whatever it does with a failing status
            // happens before the caller gets the value back.
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Five doubles are written in the order First to Fifth, matching the native argument
        /// order; GetMarkerSearchnotchData further down returns only four. The out arguments are
        /// positional and carry no labels, so a caller who swaps two variables gets those two
        /// values swapped.
        /// </summary>
        public int GetMarkerSearchNotchDataOpt(int Channel, out double First, out double Second, out double Third, out double Fourth, out double Fifth)
        {
            int returnValue = PInvoke.GetMarkerSearchNotchDataOpt(_handle, Channel, out First, out Second, out Third, out Fourth, out Fifth);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Reads the define value as a double for one channel. SetMarkerSearchNotchDefine below
        /// sends a double through the same Channel argument, so a read-back after a set must pass
        /// the same channel number.
        /// </summary>
        public int GetMarkerSearchNotchDefine(int Channel, out double Define)
        {
            int returnValue = PInvoke.GetMarkerSearchNotchDefine(_handle, Channel, out Define);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Neither Channel nor Define is range-checked in managed code. Out-of-range numbers reach
        /// the native function unchanged, and any rejection can only come back as the returned
        /// status.
        /// </summary>
        public int SetMarkerSearchNotchDefine(int Channel, double Define)
        {
            int returnValue = PInvoke.SetMarkerSearchNotchDefine(_handle, Channel, Define);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The high and low shape values each have their own getter and setter. Changing one sends
        /// nothing for the other, so adjusting both takes two calls, and this code imposes no order
        /// between them.
        /// </summary>
        public int GetMarkerSearchNotchShapeHigh(int Channel, out double Value)
        {
            int returnValue = PInvoke.GetMarkerSearchNotchShapeHigh(_handle, Channel, out Value);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMarkerSearchNotchShapeHigh(int Channel, double Value)
        {
            int returnValue = PInvoke.SetMarkerSearchNotchShapeHigh(_handle, Channel, Value);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMarkerSearchNotchShapeLow(int Channel, out double Value)
        {
            int returnValue = PInvoke.GetMarkerSearchNotchShapeLow(_handle, Channel, out Value);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Each call is checked by TestForError on its own. If the high value was set first and
        /// this call fails, the high value already sent is not undone here.
        /// </summary>
        public int SetMarkerSearchNotchShapeLow(int Channel, double Value)
        {
            int returnValue = PInvoke.SetMarkerSearchNotchShapeLow(_handle, Channel, Value);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// State travels as a plain int in both directions. No enum or mapping is applied, so any
        /// integer the native side writes is returned as is.
        /// </summary>
        public int GetMarkerSearchNotchShapeState(int Channel, out int State)
        {
            int returnValue = PInvoke.GetMarkerSearchNotchShapeState(_handle, Channel, out State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Whatever int is given, for example 0, 1 or -1, is forwarded unchanged; the wrapper does
        /// not limit it to an on/off pair.
        /// </summary>
        public int SetMarkerSearchNotchShapeState(int Channel, int State)
        {
            int returnValue = PInvoke.SetMarkerSearchNotchShapeState(_handle, Channel, State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The matching getter is GetMarkerSearchNotChState at the top of the class, which uses a
        /// different capitalization; both take Channel and an int state.
        /// </summary>
        public int SetMarkerSearchNotchState(int Channel, int State)
        {
            int returnValue = PInvoke.SetMarkerSearchNotchState(_handle, Channel, State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Returns four doubles through out arguments, one fewer than GetMarkerSearchNotchDataOpt.
        /// A call like GetMarkerSearchnotchData(1, out a, out b, out c, out d) fills a to d from
        /// channel 1, and the int result is still only the status.
        /// </summary>
        public int GetMarkerSearchnotchData(int Channel, out double First, out double Second, out double Third, out double Fourth)
        {
            int returnValue = PInvoke.GetMarkerSearchnotchData(_handle, Channel, out First, out Second, out Third, out Fourth);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Peak comes back as an int, and PerformPeakSearch takes an int of the same name, so a
        /// value read here can be passed straight to that call without conversion.
        /// </summary>
        public int GetMarkerPeakSearch(int Channel, out int Peak)
        {
            int returnValue = PInvoke.GetMarkerPeakSearch(_handle, Channel, out Peak);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Polarity, threshold and value each reach the native side through a separate pair of
        /// functions. Reading one does not refresh the others.
        /// </summary>
        public int GetMarkerPeakSearchPolarity(int Channel, out int Polarity)
        {
            int returnValue = PInvoke.GetMarkerPeakSearchPolarity(_handle, Channel, out Polarity);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMarkerPeakSearchPolarity(int Channel, int Polarity)
        {
            int returnValue = PInvoke.SetMarkerPeakSearchPolarity(_handle, Channel, Polarity);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Threshold is a double here, while polarity is an int, so the two settings cannot be
        /// confused through the type system even though both take only Channel.
        /// </summary>
        public int GetMarkerPeakSearchThreshold(int Channel, out double Threshold)
        {
            int returnValue = PInvoke.GetMarkerPeakSearchThreshold(_handle, Channel, out Threshold);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMarkerPeakSearchThreshold(int Channel, double Threshold)
        {
            int returnValue = PInvoke.SetMarkerPeakSearchThreshold(_handle, Channel, Threshold);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMarkerPeakSearchValue(int Channel, out double Value)
        {
            int returnValue = PInvoke.GetMarkerPeakSearchValue(_handle, Channel, out Value);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The value is forwarded as a double with no rounding or scaling in managed code, so the
        /// native side receives exactly the bits the caller passed.
        /// </summary>
        public int SetMarkerPeakSearchValue(int Channel, double Value)
        {
            int returnValue = PInvoke.SetMarkerPeakSearchValue(_handle, Channel, Value);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Takes the peak selector as an argument instead of reading it from a stored setting.
        /// Polarity, threshold and value are set by separate calls, and nothing here checks that
        /// they were made before this one.
        /// </summary>
        public int PerformPeakSearch(int Channel, int Peak)
        {
            int returnValue = PInvoke.PerformPeakSearch(_handle, Channel, Peak);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The multi-peak polarity, threshold and value setters and getters repeat the single-peak
        /// ones with their own PInvoke entries. A setting sent through one group goes to a
        /// different native function from its counterpart in the other group.
        /// </summary>
        public int GetMarkerMultiPeakSearchPolarity(int Channel, out int Polarity)
        {
            int returnValue = PInvoke.GetMarkerMultiPeakSearchPolarity(_handle, Channel, out Polarity);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMarkerMultiPeakSearchPolarity(int Channel, int Polarity)
        {
            int returnValue = PInvoke.SetMarkerMultiPeakSearchPolarity(_handle, Channel, Polarity);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMarkerMultiPeakSearchThreshold(int Channel, out double Threshold)
        {
            int returnValue = PInvoke.GetMarkerMultiPeakSearchThreshold(_handle, Channel, out Threshold);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Like the single-peak threshold, this takes a double with no managed check. A negative or
        /// zero value reaches the native call unchanged.
        /// </summary>
        public int SetMarkerMultiPeakSearchThreshold(int Channel, double Threshold)
        {
            int returnValue = PInvoke.SetMarkerMultiPeakSearchThreshold(_handle, Channel, Threshold);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMarkerMultiPeakSearchValue(int Channel, out double Value)
        {
            int returnValue = PInvoke.GetMarkerMultiPeakSearchValue(_handle, Channel, out Value);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMarkerMultiPeakSearchValue(int Channel, double Value)
        {
            int returnValue = PInvoke.SetMarkerMultiPeakSearchValue(_handle, Channel, Value);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Unlike PerformPeakSearch, this takes no selector, only Channel, so what it operates on
        /// depends only on what was already sent for that channel.
        /// </summary>
        public int PerformMultiPeakSearch(int Channel)
        {
            int returnValue = PInvoke.PerformMultiPeakSearch(_handle, Channel);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// All, state, start and stop for the search range each go through their own native
        /// function. Adjusting a range therefore takes several independent calls, each checked
        /// separately by TestForError.
        /// </summary>
        public int GetMarkerSearchRangeAll(int Channel, out int State)
        {
            int returnValue = PInvoke.GetMarkerSearchRangeAll(_handle, Channel, out State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMarkerSearchRangeAll(int Channel, int State)
        {
            int returnValue = PInvoke.SetMarkerSearchRangeAll(_handle, Channel, State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The start and stop getters write their result into an out double named Define. Their
        /// setters take a double named Start, and both setters pass it on unchanged.
        /// </summary>
        public int GetMarkerSearchRangeStart(int Channel, out double Define)
        {
            int returnValue = PInvoke.GetMarkerSearchRangeStart(_handle, Channel, out Define);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMarkerSearchRangeStart(int Channel, double Start)
        {
            int returnValue = PInvoke.SetMarkerSearchRangeStart(_handle, Channel, Start);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMarkerSearchRangeState(int Channel, out int State)
        {
            int returnValue = PInvoke.GetMarkerSearchRangeState(_handle, Channel, out State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// State is an int forwarded unchanged. Whether it interacts with the all-range state is
        /// decided outside this class, since the two setters call separate native functions.
        /// </summary>
        public int SetMarkerSearchRangeState(int Channel, int State)
        {
            int returnValue = PInvoke.SetMarkerSearchRangeState(_handle, Channel, State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMarkerSearchRangeStop(int Channel, out double Define)
        {
            int returnValue = PInvoke.GetMarkerSearchRangeStop(_handle, Channel, out Define);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The double named Start here is the value that reaches the native stop setter for this
        /// channel.
        /// </summary>
        public int SetMarkerSearchRangeStop(int Channel, double Start)
        {
            int returnValue = PInvoke.SetMarkerSearchRangeStop(_handle, Channel, Start);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Target is read as an int, matching the int Target parameter of PerformTargetSearch, so
        /// the read value can be passed straight back in.
        /// </summary>
        public int GetMarkerTargetSearch(int Channel, out int Target)
        {
            int returnValue = PInvoke.GetMarkerTargetSearch(_handle, Channel, out Target);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Transition is an int in both the getter and the setter, forwarded without any mapping.
        /// </summary>
        public int GetMarkerTargetSearchTransition(int Channel, out int Transition)
        {
            int returnValue = PInvoke.GetMarkerTargetSearchTransition(_handle, Channel, out Transition);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMarkerTargetSearchTransition(int Channel, int Transition)
        {
            int returnValue = PInvoke.SetMarkerTargetSearchTransition(_handle, Channel, Transition);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMarkerTargetSearchValue(int Channel, out double Value)
        {
            int returnValue = PInvoke.GetMarkerTargetSearchValue(_handle, Channel, out Value);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The target value is a double sent unchanged. It has its own native function, separate
        /// from the multi-target value further down.
        /// </summary>
        public int SetMarkerTargetSearchValue(int Channel, double Value)
        {
            int returnValue = PInvoke.SetMarkerTargetSearchValue(_handle, Channel, Value);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Takes Channel and the target selector. Transition and value are earlier calls, and
        /// nothing here checks that they have been made.
        /// </summary>
        public int PerformTargetSearch(int Channel, int Target)
        {
            int returnValue = PInvoke.PerformTargetSearch(_handle, Channel, Target);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The multi-target transition and value mirror the single-target ones but call separate
        /// PInvoke functions, so setting one group leaves the other group's calls untouched.
        /// </summary>
        public int GetMarkerMultiTargetSearchTransition(int Channel, out int Transition)
        {
            int returnValue = PInvoke.GetMarkerMultiTargetSearchTransition(_handle, Channel, out Transition);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMarkerMultiTargetSearchTransition(int Channel, int Transition)
        {
            int returnValue = PInvoke.SetMarkerMultiTargetSearchTransition(_handle, Channel, Transition);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMarkerMultiTargetSearchValue(int Channel, out double Value)
        {
            int returnValue = PInvoke.GetMarkerMultiTargetSearchValue(_handle, Channel, out Value);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMarkerMultiTargetSearchValue(int Channel, double Value)
        {
            int returnValue = PInvoke.SetMarkerMultiTargetSearchValue(_handle, Channel, Value);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Takes only Channel, like PerformMultiPeakSearch, so no per-call selector is passed.
        /// </summary>
        public int PerformMultiTargetSearch(int Channel)
        {
            int returnValue = PInvoke.PerformMultiTargetSearch(_handle, Channel);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Marker methods add a Marker index after Channel. Both are ints, so swapping them still
        /// compiles: (2, 1) instead of (1, 2) addresses channel 2, marker 1 rather than channel 1,
        /// marker 2.
        /// </summary>
        public int SetMarkerActive(int Channel, int Marker)
        {
            int returnValue = PInvoke.SetMarkerActive(_handle, Channel, Marker);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// SetMarkerMove and SetMarkerSet have the same three-int signature but call different
        /// native functions, so mixing up the two names still compiles without a type error.
        /// </summary>
        public int SetMarkerMove(int Channel, int Marker, int Mk_Pos)
        {
            int returnValue = PInvoke.SetMarkerMove(_handle, Channel, Marker, Mk_Pos);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMarkerSet(int Channel, int Marker, int Mk_Pos)
        {
            int returnValue = PInvoke.SetMarkerSet(_handle, Channel, Marker, Mk_Pos);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The state is read per channel and marker pair. The setter below takes the same two
        /// indices followed by an int state.
        /// </summary>
        public int GetMarkerState(int Channel, int Marker, out int State)
        {
            int returnValue = PInvoke.GetMarkerState(_handle, Channel, Marker, out State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMarkerState(int Channel, int Marker, int State)
        {
            int returnValue = PInvoke.SetMarkerState(_handle, Channel, Marker, State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The X position is a double per channel and marker. SetMarkerXPosition sends a double
        /// back through the same pair of indices.
        /// </summary>
        public int GetMarkerXPosition(int Channel, int Marker, out double Position)
        {
            int returnValue = PInvoke.GetMarkerXPosition(_handle, Channel, Marker, out Position);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMarkerXPosition(int Channel, int Marker, double Position)
        {
            int returnValue = PInvoke.SetMarkerXPosition(_handle, Channel, Marker, Position);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The Y position can only be read here; this group has no setter that takes a Y value.
        /// </summary>
        public int GetMarkerYPosition(int Channel, int Marker, out double Position)
        {
            int returnValue = PInvoke.GetMarkerYPosition(_handle, Channel, Marker, out Position);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Takes only Channel, so the call covers the whole channel's multi-source setup rather
        /// than one source index.
        /// </summary>
        public int ClearAllMultiSource(int Channel)
        {
            int returnValue = PInvoke.ClearAllMultiSource(_handle, Channel);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Type is exchanged as an int. The getter and the setter spell MultiSOurce as in their
        /// PInvoke names, and callers must use that spelling.
        /// </summary>
        public int GetMultiSOurceExtModuleType(int Channel, out int Type)
        {
            int returnValue = PInvoke.GetMultiSOurceExtModuleType(_handle, Channel, out Type);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSOurceExtModuleType(int Channel, int Type)
        {
            int returnValue = PInvoke.SetMultiSOurceExtModuleType(_handle, Channel, Type);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Takes only Channel and returns the status, not an index for a new source.
        /// GetMultiSourceCount is the way to read how many sources there are.
        /// </summary>
        public int AddMultiSource(int Channel)
        {
            int returnValue = PInvoke.AddMultiSource(_handle, Channel);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Count is written through the out argument. The returned int remains the status, so a
        /// count of 0 and a status of 0 are different values from different places.
        /// </summary>
        public int GetMultiSourceCount(int Channel, out int Count)
        {
            int returnValue = PInvoke.GetMultiSourceCount(_handle, Channel, out Count);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The current external-module state is an int per channel, with no source index. The Sel
        /// variants further down add a Source_Band index.
        /// </summary>
        public int GetMultiSourceCurrentExtModuleState(int Channel, out int State)
        {
            int returnValue = PInvoke.GetMultiSourceCurrentExtModuleState(_handle, Channel, out State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceCurrentExtModuleState(int Channel, int State)
        {
            int returnValue = PInvoke.SetMultiSourceCurrentExtModuleState(_handle, Channel, State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Takes only Channel and passes nothing else. Whatever it finalizes is decided by calls
        /// made earlier on the same handle.
        /// </summary>
        public int SetMultiSourceDone(int Channel)
        {
            int returnValue = PInvoke.SetMultiSourceDone(_handle, Channel);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Highest and lowest frequency are read-only doubles in this class; there is no matching
        /// setter for either.
        /// </summary>
        public int GetMultiSourceHighestFrequency(int Channel, out double Frequency)
        {
            int returnValue = PInvoke.GetMultiSourceHighestFrequency(_handle, Channel, out Frequency);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The external and internal last-defined settings take a Source index after Channel. The
        /// receiver and receiver-source ones further down take only Channel, so those calls have no
        /// per-source form.
        /// </summary>
        public int GetMultiSourceLastDefinedExternalCWState(int Channel, int Source, out int State)
        {
            int returnValue = PInvoke.GetMultiSourceLastDefinedExternalCWState(_handle, Channel, Source, out State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceLastDefinedExternalCWState(int Channel, int Source, int State)
        {
            int returnValue = PInvoke.SetMultiSourceLastDefinedExternalCWState(_handle, Channel, Source, State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Divisor is an int, so a value like 2.5 cannot be passed through these methods; the
        /// caller must settle on an integer first.
        /// </summary>
        public int GetMultiSourceLastDefinedExternalDivisor(int Channel, int Source, out int Divisor)
        {
            int returnValue = PInvoke.GetMultiSourceLastDefinedExternalDivisor(_handle, Channel, Source, out Divisor);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceLastDefinedExternalDivisor(int Channel, int Source, int Divisor)
        {
            int returnValue = PInvoke.SetMultiSourceLastDefinedExternalDivisor(_handle, Channel, Source, Divisor);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The offset is a double, unlike divisor and multiplier, and is forwarded without scaling.
        /// </summary>
        public int GetMultiSourceLastDefinedExternalFrequencyOffset(int Channel, int Source, out double Offset)
        {
            int returnValue = PInvoke.GetMultiSourceLastDefinedExternalFrequencyOffset(_handle, Channel, Source, out Offset);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceLastDefinedExternalFrequencyOffset(int Channel, int Source, double Offset)
        {
            int returnValue = PInvoke.SetMultiSourceLastDefinedExternalFrequencyOffset(_handle, Channel, Source, Offset);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMultiSourceLastDefinedExternalMultiplier(int Channel, int Source, out int Multiplier)
        {
            int returnValue = PInvoke.GetMultiSourceLastDefinedExternalMultiplier(_handle, Channel, Source, out Multiplier);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceLastDefinedExternalMultiplier(int Channel, int Source, int Multiplier)
        {
            int returnValue = PInvoke.SetMultiSourceLastDefinedExternalMultiplier(_handle, Channel, Source, Multiplier);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The internal group mirrors the external one: CW state, divisor, offset and multiplier,
        /// each keyed by Channel and Source and each calling its own native function.
        /// </summary>
        public int GetMultiSourceLastDefinedInternalCWState(int Channel, int Source, out int State)
        {
            int returnValue = PInvoke.GetMultiSourceLastDefinedInternalCWState(_handle, Channel, Source, out State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceLastDefinedInternalCWState(int Channel, int Source, int State)
        {
            int returnValue = PInvoke.SetMultiSourceLastDefinedInternalCWState(_handle, Channel, Source, State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMultiSourceLastDefinedInternalDivisor(int Channel, int Source, out int Divisor)
        {
            int returnValue = PInvoke.GetMultiSourceLastDefinedInternalDivisor(_handle, Channel, Source, out Divisor);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceLastDefinedInternalDivisor(int Channel, int Source, int Divisor)
        {
            int returnValue = PInvoke.SetMultiSourceLastDefinedInternalDivisor(_handle, Channel, Source, Divisor);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Both Source and Offset pass through unchanged; a Source index the instrument does not
        /// have is caught only by the native status.
        /// </summary>
        public int GetMultiSourceLastDefinedInternalFrequencyOffset(int Channel, int Source, out double Offset)
        {
            int returnValue = PInvoke.GetMultiSourceLastDefinedInternalFrequencyOffset(_handle, Channel, Source, out Offset);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceLastDefinedInternalFrequencyOffset(int Channel, int Source, double Offset)
        {
            int returnValue = PInvoke.SetMultiSourceLastDefinedInternalFrequencyOffset(_handle, Channel, Source, Offset);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMultiSourceLastDefinedInternalMultiplier(int Channel, int Source, out int Multiplier)
        {
            int returnValue = PInvoke.GetMultiSourceLastDefinedInternalMultiplier(_handle, Channel, Source, out Multiplier);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceLastDefinedInternalMultiplier(int Channel, int Source, int Multiplier)
        {
            int returnValue = PInvoke.SetMultiSourceLastDefinedInternalMultiplier(_handle, Channel, Source, Multiplier);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The receiver group has the same four settings as the external and internal groups but
        /// takes only Channel, with no Source argument.
        /// </summary>
        public int GetMultiSourceLastDefinedReceiverCWState(int Channel, out int State)
        {
            int returnValue = PInvoke.GetMultiSourceLastDefinedReceiverCWState(_handle, Channel, out State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceLastDefinedReceiverCWState(int Channel, int State)
        {
            int returnValue = PInvoke.SetMultiSourceLastDefinedReceiverCWState(_handle, Channel, State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMultiSourceLastDefinedReceiverDivisor(int Channel, out int Divisor)
        {
            int returnValue = PInvoke.GetMultiSourceLastDefinedReceiverDivisor(_handle, Channel, out Divisor);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceLastDefinedReceiverDivisor(int Channel, int Divisor)
        {
            int returnValue = PInvoke.SetMultiSourceLastDefinedReceiverDivisor(_handle, Channel, Divisor);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMultiSourceLastDefinedReceiverFrequencyOffset(int Channel, out double Offset)
        {
            int returnValue = PInvoke.GetMultiSourceLastDefinedReceiverFrequencyOffset(_handle, Channel, out Offset);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceLastDefinedReceiverFrequencyOffset(int Channel, double Offset)
        {
            int returnValue = PInvoke.SetMultiSourceLastDefinedReceiverFrequencyOffset(_handle, Channel, Offset);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The multiplier is an int, matching the divisor, so the receiver settings take integer
        /// ratio terms and a double offset.
        /// </summary>
        public int GetMultiSourceLastDefinedReceiverMultiplier(int Channel, out int Multiplier)
        {
            int returnValue = PInvoke.GetMultiSourceLastDefinedReceiverMultiplier(_handle, Channel, out Multiplier);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceLastDefinedReceiverMultiplier(int Channel, int Multiplier)
        {
            int returnValue = PInvoke.SetMultiSourceLastDefinedReceiverMultiplier(_handle, Channel, Multiplier);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The receiver-source group repeats the receiver group's four settings through separate
        /// native functions, again keyed only by Channel.
        /// </summary>
        public int GetMultiSourceLastDefinedReceiverSourceCWState(int Channel, out int State)
        {
            int returnValue = PInvoke.GetMultiSourceLastDefinedReceiverSourceCWState(_handle, Channel, out State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceLastDefinedReceiverSourceCWState(int Channel, int State)
        {
            int returnValue = PInvoke.SetMultiSourceLastDefinedReceiverSourceCWState(_handle, Channel, State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMultiSourceLastDefinedReceiverSourceDivisor(int Channel, out int Divisor)
        {
            int returnValue = PInvoke.GetMultiSourceLastDefinedReceiverSourceDivisor(_handle, Channel, out Divisor);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceLastDefinedReceiverSourceDivisor(int Channel, int Divisor)
        {
            int returnValue = PInvoke.SetMultiSourceLastDefinedReceiverSourceDivisor(_handle, Channel, Divisor);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMultiSourceLastDefinedReceiverSourceFrequencyOffset(int Channel, out double Offset)
        {
            int returnValue = PInvoke.GetMultiSourceLastDefinedReceiverSourceFrequencyOffset(_handle, Channel, out Offset);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceLastDefinedReceiverSourceFrequencyOffset(int Channel, double Offset)
        {
            int returnValue = PInvoke.SetMultiSourceLastDefinedReceiverSourceFrequencyOffset(_handle, Channel, Offset);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMultiSourceLastDefinedReceiverSourceMultiplier(int Channel, out int Multiplier)
        {
            int returnValue = PInvoke.GetMultiSourceLastDefinedReceiverSourceMultiplier(_handle, Channel, out Multiplier);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceLastDefinedReceiverSourceMultiplier(int Channel, int Multiplier)
        {
            int returnValue = PInvoke.SetMultiSourceLastDefinedReceiverSourceMultiplier(_handle, Channel, Multiplier);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Start and stop frequency are separate doubles with their own setters. Nothing here
        /// checks that start is below stop, so 5e9 for start and 1e9 for stop are both forwarded as
        /// given.
        /// </summary>
        public int GetMultiSourceLastDefinedStartFrequency(int Channel, out double Frequency)
        {
            int returnValue = PInvoke.GetMultiSourceLastDefinedStartFrequency(_handle, Channel, out Frequency);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceLastDefinedStartFrequency(int Channel, double Frequency)
        {
            int returnValue = PInvoke.SetMultiSourceLastDefinedStartFrequency(_handle, Channel, Frequency);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMultiSourceLastDefinedStopFrequency(int Channel, out double Frequency)
        {
            int returnValue = PInvoke.GetMultiSourceLastDefinedStopFrequency(_handle, Channel, out Frequency);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourceLastDefinedStopFrequency(int Channel, double Frequency)
        {
            int returnValue = PInvoke.SetMultiSourceLastDefinedStopFrequency(_handle, Channel, Frequency);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMultiSourceLowestFrequency(int Channel, out double Frequency)
        {
            int returnValue = PInvoke.GetMultiSourceLowestFrequency(_handle, Channel, out Frequency);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Phase inversion state is an int per channel, read and written through its own pair of
        /// native functions.
        /// </summary>
        public int GetMultiSourcePhaseInversionState(int Channel, out int State)
        {
            int returnValue = PInvoke.GetMultiSourcePhaseInversionState(_handle, Channel, out State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetMultiSourcePhaseInversionState(int Channel, int State)
        {
            int returnValue = PInvoke.SetMultiSourcePhaseInversionState(_handle, Channel, State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetMultiSourceState(int Channel, out int State)
        {
            int returnValue = PInvoke.GetMultiSourceState(_handle, Channel, out State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The overall multi-source state is set per channel with an int, separately from the
        /// per-source CW states above.
        /// </summary>
        public int SetMultiSourceState(int Channel, int State)
        {
            int returnValue = PInvoke.SetMultiSourceState(_handle, Channel, State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The Sel variants add Source_Band after Channel. The state here is keyed by channel and
        /// band instead of channel only, as in GetMultiSourceCurrentExtModuleState.
        /// </summary>
        public int GetSelMultiSOurceCurrentExtModuleState(int Channel, int Source_Band, out int State)
        {
            int returnValue = PInvoke.GetSelMultiSOurceCurrentExtModuleState(_handle, Channel, Source_Band, out State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetSelMultiSOurceCurrentExtModuleState(int Channel, int Source_Band, int State)
        {
            int returnValue = PInvoke.SetSelMultiSOurceCurrentExtModuleState(_handle, Channel, Source_Band, State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Channel, Source_Band and Source are three ints in a row, so (1, 2, 3) means channel 1,
        /// band 2, source 3. Any reordering still compiles and addresses a different combination.
        /// </summary>
        public int GetSelMultiSOurceLastDefinedExternalCWState(int Channel, int Source_Band, int Source, out int State)
        {
            int returnValue = PInvoke.GetSelMultiSOurceLastDefinedExternalCWState(_handle, Channel, Source_Band, Source, out State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetSelMultiSOurceLastDefinedExternalCWState(int Channel, int Source_Band, int Source, int State)
        {
            int returnValue = PInvoke.SetSelMultiSOurceLastDefinedExternalCWState(_handle, Channel, Source_Band, Source, State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int GetSelMultiSOurceLastDefinedExternalDivisor(int Channel, int Source_Band, int Source, out int Divisor)
        {
            int returnValue = PInvoke.GetSelMultiSOurceLastDefinedExternalDivisor(_handle, Channel, Source_Band, Source, out Divisor);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetSelMultiSOurceLastDefinedExternalDivisor(int Channel, int Source_Band, int Source, int Divisor)
        {
            int returnValue = PInvoke.SetSelMultiSOurceLastDefinedExternalDivisor(_handle, Channel, Source_Band, Source, Divisor);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// The offset is a double keyed by channel, band and source. The setter below forwards the
        /// same three indices before the value.
        /// </summary>
        public int GetSelMultiSOurceLastDefinedExternalFrequencyOffset(int Channel, int Source_Band, int Source, out double Offset)
        {
            int returnValue = PInvoke.GetSelMultiSOurceLastDefinedExternalFrequencyOffset(_handle, Channel, Source_Band, Source, out Offset);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetSelMultiSOurceLastDefinedExternalFrequencyOffset(int Channel, int Source_Band, int Source, double Offset)
        {
            int returnValue = PInvoke.SetSelMultiSOurceLastDefinedExternalFrequencyOffset(_handle, Channel, Source_Band, Source, Offset);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Multiplier stays an int in the band-selected form, as in the other multiplier methods.
        /// </summary>
        public int GetSelMultiSOurceLastDefinedExternalMultiplier(int Channel, int Source_Band, int Source, out int Multiplier)
        {
            int returnValue = PInvoke.GetSelMultiSOurceLastDefinedExternalMultiplier(_handle, Channel, Source_Band, Source, out Multiplier);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        public int SetSelMultiSOurceLastDefinedExternalMultiplier(int Channel, int Source_Band, int Source, int Multiplier)
        {
            int returnValue = PInvoke.SetSelMultiSOurceLastDefinedExternalMultiplier(_handle, Channel, Source_Band, Source, Multiplier);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

        /// <summary>
        /// Reads the internal CW state for one channel, band and source. As everywhere else in this
        /// class, the int result is the status that TestForError has already received.
        /// </summary>
        public int GetSelMultiSOurceLastDefinedInternalCWState(int Channel, int Source_Band, int Source, out int State)
        {
            int returnValue = PInvoke.GetSelMultiSOurceLastDefinedInternalCWState(_handle, Channel, Source_Band, Source, out State);
            PInvoke.TestForError(_handle,returnValue);
			return returnValue;
	    }

    }
}
