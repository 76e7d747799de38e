/*
 * Fills native structures through raw pointers. Some routines set the first six 32-bit words of a
 * structure to zero, and most copy a null-terminated sbyte string into a fixed-size buffer. Each
 * copy is capped one byte short of the buffer, and a zero is then written into that last byte.
 * Each numbered CopyFixedStringN family has one overload per destination pointer type, and that
 * type alone sets the buffer size: 1024, 64, 2048, 512, 255, 128, 9 or 256 bytes.
 * CopyBoundedStringN takes the size from the caller instead, the Construct variants also return
 * the pointer they were given, and GetFilterSize counts how many snapshot filter fields hold a
 * non-default value.
 */
#pragma warning disable 1591

internal partial class Module1 {

    /// <summary>
    /// Writes zero into six consecutive 32-bit ints from the start of s, so the first 24 bytes
    /// become zero and any bytes past offset 24 keep their old content. Nothing checks s, so it
    /// must be non-null and point to at least 24 writable bytes.
    /// </summary>
    internal static unsafe void Clear(VxSdk.ii* s) {
        ((int*)s)[0] = 0;
        ((int*)s)[1] = 0;
        ((int*)s)[2] = 0;
        ((int*)s)[3] = 0;
        ((int*)s)[4] = 0;
        ((int*)s)[5] = 0;
    }

    /// <summary>
    /// Treats dst as a 1024-byte buffer, so the caller must pass at least that many writable bytes.
    /// A null src makes the call a no-op that leaves dst's previous content in place rather than
    /// emptying it.
    /// </summary>
    internal static unsafe void CopyFixedString1(a.eh* dst, sbyte* src) {
        if ((src != null)) {
            // The count 1023 is one less than the size 1024, so at most 1023 characters are
            // copied. The statement after this always writes zero at index 1023, so dst ends in a
            // terminator even when src is 1023 characters or longer. With the usual strncpy_s
            // behavior, a 1500-character src leaves its first 1023 characters followed by a zero.
            strncpy_s((sbyte*)dst, 1024u, src, 1023u);
            ((sbyte*)dst)[1023] = 0;
        }
    }

    /// <summary>
    /// Same pattern for a 64-byte buffer: at most 63 characters are copied, and index 63 is set to
    /// zero afterwards.
    /// </summary>
    internal static unsafe void CopyFixedString1(a.ei* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 64u, src, 63u);
            ((sbyte*)dst)[63] = 0;
        }
    }

    /// <summary>
    /// The largest buffer in the family, 2048 bytes, holds at most 2047 characters before the
    /// forced zero at index 2047.
    /// </summary>
    internal static unsafe void CopyFixedString1(a.ej* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 2048u, src, 2047u);
            ((sbyte*)dst)[2047] = 0;
        }
    }

    /// <summary>
    /// A 512-byte buffer, so a src of 600 characters keeps its first 511 and ends with the zero at
    /// index 511.
    /// </summary>
    internal static unsafe void CopyFixedString1(a.ek* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 512u, src, 511u);
            ((sbyte*)dst)[511] = 0;
        }
    }

    /// <summary>
    /// Here the buffer is taken as 255 bytes rather than 256. At most 254 characters fit, and index
    /// 254 is the one set to zero.
    /// </summary>
    internal static unsafe void CopyFixedString1(a.el* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 255u, src, 254u);
            ((sbyte*)dst)[254] = 0;
        }
    }

    /// <summary>
    /// A 128-byte buffer: up to 127 characters, then a zero at index 127.
    /// </summary>
    internal static unsafe void CopyFixedString1(a.em* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 128u, src, 127u);
            ((sbyte*)dst)[127] = 0;
        }
    }

    /// <summary>
    /// The smallest buffer, 9 bytes, holds at most 8 characters plus the zero at index 8. A
    /// 12-character src is cut to its first 8.
    /// </summary>
    internal static unsafe void CopyFixedString1(a.en* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 9u, src, 8u);
            ((sbyte*)dst)[8] = 0;
        }
    }

    /// <summary>
    /// A 256-byte buffer, one byte larger than the 255-byte overload above: up to 255 characters,
    /// with the terminator at index 255.
    /// </summary>
    internal static unsafe void CopyFixedString1(a.eo* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 256u, src, 255u);
            ((sbyte*)dst)[255] = 0;
        }
    }

    /// <summary>
    /// Caller-sized version of the copies above. dstSize is the full buffer length including the
    /// terminator, and the caller must make sure dst really has that many writable bytes.
    /// </summary>
    internal static unsafe void CopyBoundedString1(sbyte* dst, sbyte* src, int dstSize) {
        // All three conditions must hold, or dst is left untouched. A zero or negative dstSize
        // would make dstSize - 1 negative, which breaks both the uint casts and the final index,
        // so it is turned away here.
        if (((dst != null) && (src != null) && (dstSize > 0))) {
            // dstSize is known to be positive, so both uint casts keep their values. With dstSize
            // 16, at most 15 characters are copied. With dstSize 1, the count is 0, so only the
            // terminator is written and dst becomes an empty string.
            strncpy_s(dst, (uint)dstSize, src, (uint)(dstSize - 1));
            // Writes the terminator at the last index regardless of src length, so dst is always
            // null-terminated when the guard passed.
            dst[(dstSize - 1)] = 0;
        }
    }

    /// <summary>
    /// Second family, with the same eight pointer types and sizes as CopyFixedString1. The families
    /// do not share code, so a size changed in one must be changed separately in every family that
    /// should match it.
    /// </summary>
    internal static unsafe void CopyFixedString2(a.eh* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 1024u, src, 1023u);
            ((sbyte*)dst)[1023] = 0;
        }
    }

    /// <summary>
    /// 64-byte buffer, at most 63 characters; a null src leaves dst unchanged.
    /// </summary>
    internal static unsafe void CopyFixedString2(a.ei* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 64u, src, 63u);
            ((sbyte*)dst)[63] = 0;
        }
    }

    internal static unsafe void CopyFixedString2(a.ej* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 2048u, src, 2047u);
            ((sbyte*)dst)[2047] = 0;
        }
    }

    internal static unsafe void CopyFixedString2(a.ek* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 512u, src, 511u);
            ((sbyte*)dst)[511] = 0;
        }
    }

    internal static unsafe void CopyFixedString2(a.el* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 255u, src, 254u);
            ((sbyte*)dst)[254] = 0;
        }
    }

    internal static unsafe void CopyFixedString2(a.em* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 128u, src, 127u);
            ((sbyte*)dst)[127] = 0;
        }
    }

    internal static unsafe void CopyFixedString2(a.en* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 9u, src, 8u);
            ((sbyte*)dst)[8] = 0;
        }
    }

    internal static unsafe void CopyFixedString2(a.eo* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 256u, src, 255u);
            ((sbyte*)dst)[255] = 0;
        }
    }

    /// <summary>
    /// Same guard and sizing as CopyBoundedString1: a null pointer or a dstSize of 0 or less makes
    /// the call a no-op.
    /// </summary>
    internal static unsafe void CopyBoundedString2(sbyte* dst, sbyte* src, int dstSize) {
        if (((dst != null) && (src != null) && (dstSize > 0))) {
            strncpy_s(dst, (uint)dstSize, src, (uint)(dstSize - 1));
            dst[(dstSize - 1)] = 0;
        }
    }

    /// <summary>
    /// Passes s to ahc and returns the same pointer, so construction can sit inside an expression.
    /// </summary>
    internal static unsafe VxSdk.VxNewMarker* Construct(VxSdk.VxNewMarker* s) {
        ahc(s);
        return s;
    }

    /// <summary>
    /// Same call as Construct, for callers that do not need the pointer back.
    /// </summary>
    internal static unsafe void Init(VxSdk.VxNewMarker* s) {
        ahc(s);
    }

    /// <summary>
    /// Zeroes the first 24 bytes of a ja through six int writes, the same layout Clear uses for ii.
    /// </summary>
    internal static unsafe void Clear(VxSdk.ja* s) {
        ((int*)s)[0] = 0;
        ((int*)s)[1] = 0;
        ((int*)s)[2] = 0;
        ((int*)s)[3] = 0;
        ((int*)s)[4] = 0;
        ((int*)s)[5] = 0;
    }

    /// <summary>
    /// Performs the same six zero writes as Clear and Reset for ja. All three leave the structure
    /// in the same state, so which one a caller uses only matters for whether s comes back.
    /// </summary>
    internal static unsafe VxSdk.ja* Construct(VxSdk.ja* s) {
        ((int*)s)[0] = 0;
        ((int*)s)[1] = 0;
        ((int*)s)[2] = 0;
        ((int*)s)[3] = 0;
        ((int*)s)[4] = 0;
        ((int*)s)[5] = 0;
        return s;
    }

    /// <summary>
    /// Repeats the zeroing, so a ja that is reused starts with the same first 24 bytes as a freshly
    /// constructed one.
    /// </summary>
    internal static unsafe void Reset(VxSdk.ja* s) {
        ((int*)s)[0] = 0;
        ((int*)s)[1] = 0;
        ((int*)s)[2] = 0;
        ((int*)s)[3] = 0;
        ((int*)s)[4] = 0;
        ((int*)s)[5] = 0;
    }

    /// <summary>
    /// Third copy family, identical in behavior to the first two: the pointer type picks the size,
    /// the count is the size minus one, and the last byte is forced to zero.
    /// </summary>
    internal static unsafe void CopyFixedString3(a.eh* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 1024u, src, 1023u);
            ((sbyte*)dst)[1023] = 0;
        }
    }

    internal static unsafe void CopyFixedString3(a.ei* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 64u, src, 63u);
            ((sbyte*)dst)[63] = 0;
        }
    }

    internal static unsafe void CopyFixedString3(a.ej* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 2048u, src, 2047u);
            ((sbyte*)dst)[2047] = 0;
        }
    }

    internal static unsafe void CopyFixedString3(a.ek* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 512u, src, 511u);
            ((sbyte*)dst)[511] = 0;
        }
    }

    internal static unsafe void CopyFixedString3(a.el* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 255u, src, 254u);
            ((sbyte*)dst)[254] = 0;
        }
    }

    internal static unsafe void CopyFixedString3(a.em* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 128u, src, 127u);
            ((sbyte*)dst)[127] = 0;
        }
    }

    /// <summary>
    /// Same 9-byte rule: eight characters at most, so longer input is truncated without an error
    /// reaching the caller.
    /// </summary>
    internal static unsafe void CopyFixedString3(a.en* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 9u, src, 8u);
            ((sbyte*)dst)[8] = 0;
        }
    }

    internal static unsafe void CopyFixedString3(a.eo* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 256u, src, 255u);
            ((sbyte*)dst)[255] = 0;
        }
    }

    /// <summary>
    /// dstSize must describe dst itself, not src. A size larger than the real buffer would let both
    /// the copy and the terminator write run past the end.
    /// </summary>
    internal static unsafe void CopyBoundedString3(sbyte* dst, sbyte* src, int dstSize) {
        if (((dst != null) && (src != null) && (dstSize > 0))) {
            strncpy_s(dst, (uint)dstSize, src, (uint)(dstSize - 1));
            dst[(dstSize - 1)] = 0;
        }
    }

    /// <summary>
    /// Fourth family. A null src is checked, but dst is not, so each caller must supply a valid
    /// destination of the size its type selects.
    /// </summary>
    internal static unsafe void CopyFixedString4(a.eh* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 1024u, src, 1023u);
            ((sbyte*)dst)[1023] = 0;
        }
    }

    internal static unsafe void CopyFixedString4(a.ei* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 64u, src, 63u);
            ((sbyte*)dst)[63] = 0;
        }
    }

    internal static unsafe void CopyFixedString4(a.ej* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 2048u, src, 2047u);
            ((sbyte*)dst)[2047] = 0;
        }
    }

    internal static unsafe void CopyFixedString4(a.ek* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 512u, src, 511u);
            ((sbyte*)dst)[511] = 0;
        }
    }

    internal static unsafe void CopyFixedString4(a.el* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 255u, src, 254u);
            ((sbyte*)dst)[254] = 0;
        }
    }

    internal static unsafe void CopyFixedString4(a.em* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 128u, src, 127u);
            ((sbyte*)dst)[127] = 0;
        }
    }

    internal static unsafe void CopyFixedString4(a.en* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 9u, src, 8u);
            ((sbyte*)dst)[8] = 0;
        }
    }

    internal static unsafe void CopyFixedString4(a.eo* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 256u, src, 255u);
            ((sbyte*)dst)[255] = 0;
        }
    }

    /// <summary>
    /// Bounded copy whose guard rejects a null dst or src and any dstSize below 1.
    /// </summary>
    internal static unsafe void CopyBoundedString4(sbyte* dst, sbyte* src, int dstSize) {
        if (((dst != null) && (src != null) && (dstSize > 0))) {
            strncpy_s(dst, (uint)dstSize, src, (uint)(dstSize - 1));
            dst[(dstSize - 1)] = 0;
        }
    }

    /// <summary>
    /// Fifth family with the same eight overloads.
    /// </summary>
    internal static unsafe void CopyFixedString5(a.eh* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 1024u, src, 1023u);
            ((sbyte*)dst)[1023] = 0;
        }
    }

    internal static unsafe void CopyFixedString5(a.ei* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 64u, src, 63u);
            ((sbyte*)dst)[63] = 0;
        }
    }

    internal static unsafe void CopyFixedString5(a.ej* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 2048u, src, 2047u);
            ((sbyte*)dst)[2047] = 0;
        }
    }

    internal static unsafe void CopyFixedString5(a.ek* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 512u, src, 511u);
            ((sbyte*)dst)[511] = 0;
        }
    }

    /// <summary>
    /// 255-byte variant: 254 characters plus the zero at index 254. A caller that assumes 256 bytes
    /// loses one character compared with the a.eo overload.
    /// </summary>
    internal static unsafe void CopyFixedString5(a.el* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 255u, src, 254u);
            ((sbyte*)dst)[254] = 0;
        }
    }

    internal static unsafe void CopyFixedString5(a.em* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 128u, src, 127u);
            ((sbyte*)dst)[127] = 0;
        }
    }

    internal static unsafe void CopyFixedString5(a.en* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 9u, src, 8u);
            ((sbyte*)dst)[8] = 0;
        }
    }

    internal static unsafe void CopyFixedString5(a.eo* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 256u, src, 255u);
            ((sbyte*)dst)[255] = 0;
        }
    }

    /// <summary>
    /// With dstSize 8, a 20-character src keeps its first 7 characters, and dst[7] becomes zero.
    /// </summary>
    internal static unsafe void CopyBoundedString5(sbyte* dst, sbyte* src, int dstSize) {
        if (((dst != null) && (src != null) && (dstSize > 0))) {
            strncpy_s(dst, (uint)dstSize, src, (uint)(dstSize - 1));
            dst[(dstSize - 1)] = 0;
        }
    }

    /// <summary>
    /// Zeroes the first 24 bytes of jx with six int writes.
    /// </summary>
    internal static unsafe void Clear(VxSdk.jx* s) {
        ((int*)s)[0] = 0;
        ((int*)s)[1] = 0;
        ((int*)s)[2] = 0;
        ((int*)s)[3] = 0;
        ((int*)s)[4] = 0;
        ((int*)s)[5] = 0;
    }

    /// <summary>
    /// Same zeroing as Clear for jx, returning s so the caller can use the initialized pointer
    /// directly.
    /// </summary>
    internal static unsafe VxSdk.jx* Construct(VxSdk.jx* s) {
        ((int*)s)[0] = 0;
        ((int*)s)[1] = 0;
        ((int*)s)[2] = 0;
        ((int*)s)[3] = 0;
        ((int*)s)[4] = 0;
        ((int*)s)[5] = 0;
        return s;
    }

    /// <summary>
    /// Resets jx to the same 24 zero bytes that Construct produces, with nothing returned.
    /// </summary>
    internal static unsafe void Reset(VxSdk.jx* s) {
        ((int*)s)[0] = 0;
        ((int*)s)[1] = 0;
        ((int*)s)[2] = 0;
        ((int*)s)[3] = 0;
        ((int*)s)[4] = 0;
        ((int*)s)[5] = 0;
    }

    /// <summary>
    /// Sixth family; like the others, it only writes to dst when src is non-null.
    /// </summary>
    internal static unsafe void CopyFixedString6(a.eh* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 1024u, src, 1023u);
            ((sbyte*)dst)[1023] = 0;
        }
    }

    internal static unsafe void CopyFixedString6(a.ei* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 64u, src, 63u);
            ((sbyte*)dst)[63] = 0;
        }
    }

    internal static unsafe void CopyFixedString6(a.ej* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 2048u, src, 2047u);
            ((sbyte*)dst)[2047] = 0;
        }
    }

    internal static unsafe void CopyFixedString6(a.ek* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 512u, src, 511u);
            ((sbyte*)dst)[511] = 0;
        }
    }

    internal static unsafe void CopyFixedString6(a.el* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 255u, src, 254u);
            ((sbyte*)dst)[254] = 0;
        }
    }

    internal static unsafe void CopyFixedString6(a.em* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 128u, src, 127u);
            ((sbyte*)dst)[127] = 0;
        }
    }

    internal static unsafe void CopyFixedString6(a.en* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 9u, src, 8u);
            ((sbyte*)dst)[8] = 0;
        }
    }

    internal static unsafe void CopyFixedString6(a.eo* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 256u, src, 255u);
            ((sbyte*)dst)[255] = 0;
        }
    }

    /// <summary>
    /// When dstSize is exactly the length of src plus one, the whole string fits and the forced
    /// terminator overwrites the zero the copy already placed there.
    /// </summary>
    internal static unsafe void CopyBoundedString6(sbyte* dst, sbyte* src, int dstSize) {
        if (((dst != null) && (src != null) && (dstSize > 0))) {
            strncpy_s(dst, (uint)dstSize, src, (uint)(dstSize - 1));
            dst[(dstSize - 1)] = 0;
        }
    }

    /// <summary>
    /// Zeroes the first 24 bytes of kf in six 32-bit steps.
    /// </summary>
    internal static unsafe void Clear(VxSdk.kf* s) {
        ((int*)s)[0] = 0;
        ((int*)s)[1] = 0;
        ((int*)s)[2] = 0;
        ((int*)s)[3] = 0;
        ((int*)s)[4] = 0;
        ((int*)s)[5] = 0;
    }

    /// <summary>
    /// Construct for kf: the same six zero writes, then returns s.
    /// </summary>
    internal static unsafe VxSdk.kf* Construct(VxSdk.kf* s) {
        ((int*)s)[0] = 0;
        ((int*)s)[1] = 0;
        ((int*)s)[2] = 0;
        ((int*)s)[3] = 0;
        ((int*)s)[4] = 0;
        ((int*)s)[5] = 0;
        return s;
    }

    /// <summary>
    /// Reset for kf leaves the same state as Construct and Clear.
    /// </summary>
    internal static unsafe void Reset(VxSdk.kf* s) {
        ((int*)s)[0] = 0;
        ((int*)s)[1] = 0;
        ((int*)s)[2] = 0;
        ((int*)s)[3] = 0;
        ((int*)s)[4] = 0;
        ((int*)s)[5] = 0;
    }

    /// <summary>
    /// Seventh family; the buffer sizes per pointer type match every other family.
    /// </summary>
    internal static unsafe void CopyFixedString7(a.eh* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 1024u, src, 1023u);
            ((sbyte*)dst)[1023] = 0;
        }
    }

    internal static unsafe void CopyFixedString7(a.ei* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 64u, src, 63u);
            ((sbyte*)dst)[63] = 0;
        }
    }

    internal static unsafe void CopyFixedString7(a.ej* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 2048u, src, 2047u);
            ((sbyte*)dst)[2047] = 0;
        }
    }

    internal static unsafe void CopyFixedString7(a.ek* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 512u, src, 511u);
            ((sbyte*)dst)[511] = 0;
        }
    }

    internal static unsafe void CopyFixedString7(a.el* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 255u, src, 254u);
            ((sbyte*)dst)[254] = 0;
        }
    }

    internal static unsafe void CopyFixedString7(a.em* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 128u, src, 127u);
            ((sbyte*)dst)[127] = 0;
        }
    }

    internal static unsafe void CopyFixedString7(a.en* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 9u, src, 8u);
            ((sbyte*)dst)[8] = 0;
        }
    }

    internal static unsafe void CopyFixedString7(a.eo* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 256u, src, 255u);
            ((sbyte*)dst)[255] = 0;
        }
    }

    /// <summary>
    /// Bounded copy; a null dst or src or a non-positive size leaves dst as it was.
    /// </summary>
    internal static unsafe void CopyBoundedString7(sbyte* dst, sbyte* src, int dstSize) {
        if (((dst != null) && (src != null) && (dstSize > 0))) {
            strncpy_s(dst, (uint)dstSize, src, (uint)(dstSize - 1));
            dst[(dstSize - 1)] = 0;
        }
    }

    /// <summary>
    /// Eighth family. The terminator is written after the copy, so dst is terminated even if the
    /// copy itself stopped early.
    /// </summary>
    internal static unsafe void CopyFixedString8(a.eh* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 1024u, src, 1023u);
            ((sbyte*)dst)[1023] = 0;
        }
    }

    internal static unsafe void CopyFixedString8(a.ei* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 64u, src, 63u);
            ((sbyte*)dst)[63] = 0;
        }
    }

    internal static unsafe void CopyFixedString8(a.ej* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 2048u, src, 2047u);
            ((sbyte*)dst)[2047] = 0;
        }
    }

    internal static unsafe void CopyFixedString8(a.ek* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 512u, src, 511u);
            ((sbyte*)dst)[511] = 0;
        }
    }

    internal static unsafe void CopyFixedString8(a.el* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 255u, src, 254u);
            ((sbyte*)dst)[254] = 0;
        }
    }

    internal static unsafe void CopyFixedString8(a.em* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 128u, src, 127u);
            ((sbyte*)dst)[127] = 0;
        }
    }

    internal static unsafe void CopyFixedString8(a.en* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 9u, src, 8u);
            ((sbyte*)dst)[8] = 0;
        }
    }

    internal static unsafe void CopyFixedString8(a.eo* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 256u, src, 255u);
            ((sbyte*)dst)[255] = 0;
        }
    }

    /// <summary>
    /// Bounded copy; the terminator goes at dstSize - 1, the last byte the caller declared.
    /// </summary>
    internal static unsafe void CopyBoundedString8(sbyte* dst, sbyte* src, int dstSize) {
        if (((dst != null) && (src != null) && (dstSize > 0))) {
            strncpy_s(dst, (uint)dstSize, src, (uint)(dstSize - 1));
            dst[(dstSize - 1)] = 0;
        }
    }

    /// <summary>
    /// Ninth family with the same eight overloads and sizes.
    /// </summary>
    internal static unsafe void CopyFixedString9(a.eh* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 1024u, src, 1023u);
            ((sbyte*)dst)[1023] = 0;
        }
    }

    internal static unsafe void CopyFixedString9(a.ei* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 64u, src, 63u);
            ((sbyte*)dst)[63] = 0;
        }
    }

    internal static unsafe void CopyFixedString9(a.ej* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 2048u, src, 2047u);
            ((sbyte*)dst)[2047] = 0;
        }
    }

    internal static unsafe void CopyFixedString9(a.ek* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 512u, src, 511u);
            ((sbyte*)dst)[511] = 0;
        }
    }

    internal static unsafe void CopyFixedString9(a.el* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 255u, src, 254u);
            ((sbyte*)dst)[254] = 0;
        }
    }

    internal static unsafe void CopyFixedString9(a.em* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 128u, src, 127u);
            ((sbyte*)dst)[127] = 0;
        }
    }

    internal static unsafe void CopyFixedString9(a.en* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 9u, src, 8u);
            ((sbyte*)dst)[8] = 0;
        }
    }

    internal static unsafe void CopyFixedString9(a.eo* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 256u, src, 255u);
            ((sbyte*)dst)[255] = 0;
        }
    }

    /// <summary>
    /// Bounded copy; dstSize 1 yields an empty string and dstSize 0 writes nothing at all.
    /// </summary>
    internal static unsafe void CopyBoundedString9(sbyte* dst, sbyte* src, int dstSize) {
        if (((dst != null) && (src != null) && (dstSize > 0))) {
            strncpy_s(dst, (uint)dstSize, src, (uint)(dstSize - 1));
            dst[(dstSize - 1)] = 0;
        }
    }

    /// <summary>
    /// Sets only two 32-bit values to zero: the int at byte offset 0 and the int at byte offset
    /// 688. Every other byte of the request keeps whatever the memory held, so this call
    /// initializes nothing else.
    /// </summary>
    internal static unsafe MediaController.MediaRequest* Construct(MediaController.MediaRequest* s) {
        ((int*)s)[0] = 0;
        *(int*)((byte*)s + 688) = 0;
        return s;
    }

    /// <summary>
    /// Tenth family; the pointer type alone decides how many bytes may be written.
    /// </summary>
    internal static unsafe void CopyFixedString10(a.eh* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 1024u, src, 1023u);
            ((sbyte*)dst)[1023] = 0;
        }
    }

    internal static unsafe void CopyFixedString10(a.ei* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 64u, src, 63u);
            ((sbyte*)dst)[63] = 0;
        }
    }

    internal static unsafe void CopyFixedString10(a.ej* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 2048u, src, 2047u);
            ((sbyte*)dst)[2047] = 0;
        }
    }

    internal static unsafe void CopyFixedString10(a.ek* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 512u, src, 511u);
            ((sbyte*)dst)[511] = 0;
        }
    }

    internal static unsafe void CopyFixedString10(a.el* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 255u, src, 254u);
            ((sbyte*)dst)[254] = 0;
        }
    }

    internal static unsafe void CopyFixedString10(a.em* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 128u, src, 127u);
            ((sbyte*)dst)[127] = 0;
        }
    }

    internal static unsafe void CopyFixedString10(a.en* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 9u, src, 8u);
            ((sbyte*)dst)[8] = 0;
        }
    }

    internal static unsafe void CopyFixedString10(a.eo* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 256u, src, 255u);
            ((sbyte*)dst)[255] = 0;
        }
    }

    /// <summary>
    /// Bounded copy with the same guard and terminator rules as the other bounded variants.
    /// </summary>
    internal static unsafe void CopyBoundedString10(sbyte* dst, sbyte* src, int dstSize) {
        if (((dst != null) && (src != null) && (dstSize > 0))) {
            strncpy_s(dst, (uint)dstSize, src, (uint)(dstSize - 1));
            dst[(dstSize - 1)] = 0;
        }
    }

    /// <summary>
    /// Returns how many of four filter fields are set, a value from 0 to 4. The end and start times
    /// count when they differ from DateTime.MinValue, and offset and width count when nonzero.
    /// </summary>
    internal static int GetFilterSize(CPPCli.SnapshotFilter filter) {
        int sizeFilter = 0;
        int sizeFilter0;
        // sizeFilter is still 0 here, so these branches set sizeFilter0 to 0 when no end time is
        // given and to 1 otherwise.
        if ((filter._endTime == System.DateTime.MinValue)) {
            sizeFilter0 = sizeFilter;
        }
        else {
            sizeFilter0 = 1;
        }
        sizeFilter = sizeFilter0;
        // For example, an end time that is set, a start time left at MinValue, an offset of 5 and
        // a width of 0 give 1 + 0 + 1 + 0 = 2.
        if ((filter._startTime != System.DateTime.MinValue)) {
            sizeFilter = (sizeFilter + 1);
        }
        // Any nonzero offset counts; only exactly zero is treated as unset.
        if ((filter._offset != 0)) {
            sizeFilter = (sizeFilter + 1);
        }
        // Width follows the same rule, so a width of 0 is never counted.
        if ((filter._width != 0)) {
            sizeFilter = (sizeFilter + 1);
        }
        // Each field adds at most 1, so the count shows how many fields are set but not which
        // ones.
        return sizeFilter;
    }

    /// <summary>
    /// Eleventh family; the overloads and buffer sizes are unchanged from the others.
    /// </summary>
    internal static unsafe void CopyFixedString11(a.eh* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 1024u, src, 1023u);
            ((sbyte*)dst)[1023] = 0;
        }
    }

    internal static unsafe void CopyFixedString11(a.ei* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 64u, src, 63u);
            ((sbyte*)dst)[63] = 0;
        }
    }

    internal static unsafe void CopyFixedString11(a.ej* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 2048u, src, 2047u);
            ((sbyte*)dst)[2047] = 0;
        }
    }

    internal static unsafe void CopyFixedString11(a.ek* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 512u, src, 511u);
            ((sbyte*)dst)[511] = 0;
        }
    }

    internal static unsafe void CopyFixedString11(a.el* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 255u, src, 254u);
            ((sbyte*)dst)[254] = 0;
        }
    }

    internal static unsafe void CopyFixedString11(a.em* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 128u, src, 127u);
            ((sbyte*)dst)[127] = 0;
        }
    }

    internal static unsafe void CopyFixedString11(a.en* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 9u, src, 8u);
            ((sbyte*)dst)[8] = 0;
        }
    }

    internal static unsafe void CopyFixedString11(a.eo* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 256u, src, 255u);
            ((sbyte*)dst)[255] = 0;
        }
    }

    /// <summary>
    /// Bounded copy; the copy and terminator rules match CopyBoundedString1.
    /// </summary>
    internal static unsafe void CopyBoundedString11(sbyte* dst, sbyte* src, int dstSize) {
        if (((dst != null) && (src != null) && (dstSize > 0))) {
            strncpy_s(dst, (uint)dstSize, src, (uint)(dstSize - 1));
            dst[(dstSize - 1)] = 0;
        }
    }

    /// <summary>
    /// Twelfth family with the same eight pointer types and sizes.
    /// </summary>
    internal static unsafe void CopyFixedString12(a.eh* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 1024u, src, 1023u);
            ((sbyte*)dst)[1023] = 0;
        }
    }

    internal static unsafe void CopyFixedString12(a.ei* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 64u, src, 63u);
            ((sbyte*)dst)[63] = 0;
        }
    }

    internal static unsafe void CopyFixedString12(a.ej* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 2048u, src, 2047u);
            ((sbyte*)dst)[2047] = 0;
        }
    }

    internal static unsafe void CopyFixedString12(a.ek* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 512u, src, 511u);
            ((sbyte*)dst)[511] = 0;
        }
    }

    internal static unsafe void CopyFixedString12(a.el* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 255u, src, 254u);
            ((sbyte*)dst)[254] = 0;
        }
    }

    internal static unsafe void CopyFixedString12(a.em* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 128u, src, 127u);
            ((sbyte*)dst)[127] = 0;
        }
    }

    internal static unsafe void CopyFixedString12(a.en* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 9u, src, 8u);
            ((sbyte*)dst)[8] = 0;
        }
    }

    internal static unsafe void CopyFixedString12(a.eo* dst, sbyte* src) {
        if ((src != null)) {
            strncpy_s((sbyte*)dst, 256u, src, 255u);
            ((sbyte*)dst)[255] = 0;
        }
    }

    /// <summary>
    /// Bounded copy; the caller is responsible for dstSize matching dst's real length.
    /// </summary>
    internal static unsafe void CopyBoundedString12(sbyte* dst, sbyte* src, int dstSize) {
        if (((dst != null) && (src != null) && (dstSize > 0))) {
            strncpy_s(dst, (uint)dstSize, src, (uint)(dstSize - 1));
            dst[(dstSize - 1)] = 0;
        }
    }

    /// <summary>
    /// Passes s to ald and returns the same pointer for use in an expression.
    /// </summary>
    internal static unsafe VxSdk.VxNewPixelSearch* Construct(VxSdk.VxNewPixelSearch* s) {
        ald(s);
        return s;
    }

    /// <summary>
    /// Makes the same ald call as Construct without returning s.
    /// </summary>
    internal static unsafe void Init(VxSdk.VxNewPixelSearch* s) {
        ald(s);
    }

    /// <summary>
    /// Zeroes the first 24 bytes of lr with six int writes.
    /// </summary>
    internal static unsafe void Clear(VxSdk.lr* s) {
        ((int*)s)[0] = 0;
        ((int*)s)[1] = 0;
        ((int*)s)[2] = 0;
        ((int*)s)[3] = 0;
        ((int*)s)[4] = 0;
        ((int*)s)[5] = 0;
    }

    /// <summary>
    /// Same zeroing as Clear for lr, then returns s.
    /// </summary>
    internal static unsafe VxSdk.lr* Construct(VxSdk.lr* s) {
        ((int*)s)[0] = 0;
        ((int*)s)[1] = 0;
        ((int*)s)[2] = 0;
        ((int*)s)[3] = 0;
        ((int*)s)[4] = 0;
        ((int*)s)[5] = 0;
        return s;
    }

    /// <summary>
    /// Zeroes the first 24 bytes of ls with the same six int writes. s must point to at least that
    /// much writable memory.
    /// </summary>
    internal static unsafe void Clear(VxSdk.ls* s) {
        ((int*)s)[0] = 0;
        ((int*)s)[1] = 0;
        ((int*)s)[2] = 0;
        ((int*)s)[3] = 0;
        ((int*)s)[4] = 0;
        ((int*)s)[5] = 0;
    }
}
