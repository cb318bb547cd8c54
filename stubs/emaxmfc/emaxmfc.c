/*
 * Stand-in for emaxmfc.dll, the EMAX maths library the EMAX component (019_Emaxbelmemexemax,
 * Emax/modCalc.vb) calls through Declare ... Lib "emaxmfc.dll". Built here as a native shared
 * library (libemaxmfc.so) with the entry points and argument forms modCalc declares: every ByRef
 * Double is the first element of the caller's array, so the functions read and write the values
 * that follow it.
 *
 * Layouts, as the callers use them:
 *  - power captures interleave six channels a sample: V1, I1, V2, I2, V3, I3 (RawDataFormatter);
 *    current captures interleave three: I1, I2, I3;
 *  - the power results (CalcPowerItems with chart type 14) and the current results (CalcCurrentTD,
 *    CalcCurrentFFT) go to the slots ClsVariableType names (042): the number ending each name is
 *    its index (VoltLtLFundRMS1_0 ... MaxAmpFreq3_113);
 *  - window functions: 0 none, 1..13 in the order of the windows' Window Functions menu
 *    (rectangle, triangular, sine, sine cubed, sine fourth, Hamming, Hanning, Blackman,
 *    Blackman-Harris 3a/3b/4a/4b, Gaussian).
 * Spectra are single-sided peak amplitudes (a sine of amplitude A shows A at its line).
 */
#include <math.h>
#include <stdlib.h>
#include <string.h>

#ifndef M_PI
#define M_PI 3.14159265358979323846
#endif

#define RESULT_SLOTS 114

/* ---------- basic signal helpers ---------- */

static double window_value(int w, int n, int count)
{
    double x = (count > 1) ? (double)n / (double)(count - 1) : 0.0; /* 0..1 */
    double t = 2.0 * M_PI * x;
    double s = sin(M_PI * x);
    switch (w) {
    case 2: return 1.0 - fabs(2.0 * x - 1.0);                                  /* triangular */
    case 3: return s;                                                           /* sine */
    case 4: return s * s * s;                                                   /* sine cubed */
    case 5: return s * s * s * s;                                               /* sine fourth */
    case 6: return 0.54 - 0.46 * cos(t);                                        /* Hamming */
    case 7: return 0.5 - 0.5 * cos(t);                                          /* Hanning */
    case 8: return 0.42 - 0.5 * cos(t) + 0.08 * cos(2 * t);                     /* Blackman */
    case 9: return 0.42323 - 0.49755 * cos(t) + 0.07922 * cos(2 * t);           /* B-H 3 term -67 dB */
    case 10: return 0.44959 - 0.49364 * cos(t) + 0.05677 * cos(2 * t);          /* B-H 3 term -61 dB */
    case 11: return 0.35875 - 0.48829 * cos(t) + 0.14128 * cos(2 * t) - 0.01168 * cos(3 * t); /* B-H 4 term -92 dB */
    case 12: return 0.40217 - 0.49703 * cos(t) + 0.09392 * cos(2 * t) - 0.00183 * cos(3 * t); /* B-H 4 term -74 dB */
    case 13: { double d = (x - 0.5) / 0.2; return exp(-0.5 * d * d); }          /* Gaussian, sigma 0.2 */
    default: return 1.0;                                                        /* 0, 1: rectangle */
    }
}

/* In-place radix-2 FFT of n (a power of two) complex values. */
static void fft(double *re, double *im, int n)
{
    for (int i = 1, j = 0; i < n; i++) {
        int bit = n >> 1;
        for (; j & bit; bit >>= 1) j ^= bit;
        j ^= bit;
        if (i < j) { double t = re[i]; re[i] = re[j]; re[j] = t; t = im[i]; im[i] = im[j]; im[j] = t; }
    }
    for (int len = 2; len <= n; len <<= 1) {
        double ang = -2 * M_PI / len, wr = cos(ang), wi = sin(ang);
        for (int i = 0; i < n; i += len) {
            double cr = 1, ci = 0;
            for (int k = 0; k < len / 2; k++) {
                int a = i + k, b = i + k + len / 2;
                double tr = re[b] * cr - im[b] * ci, ti = re[b] * ci + im[b] * cr;
                re[b] = re[a] - tr; im[b] = im[a] - ti; re[a] += tr; im[a] += ti;
                double t = cr * wr - ci * wi; ci = cr * wi + ci * wr; cr = t;
            }
        }
    }
}

/* Single-sided peak-amplitude spectrum of x[0..n-1] (window w): out[k], k = 0..n/2-1 (k/n cycles a sample).
 * A power-of-two length goes through the FFT, any other through the direct transform. */
static void amplitude_spectrum(const double *x, int n, int w, double *out)
{
    double gain = 0.0;
    double *re = (double *)malloc(sizeof(double) * (size_t)n), *im = (double *)calloc((size_t)n, sizeof(double));
    for (int i = 0; i < n; i++) { double v = window_value(w, i, n); gain += v; re[i] = x[i] * v; }
    if (gain == 0.0) gain = n;
    if ((n & (n - 1)) == 0) {
        fft(re, im, n);
        for (int k = 0; k < n / 2; k++) {
            double a = sqrt(re[k] * re[k] + im[k] * im[k]) / gain;
            out[k] = (k == 0) ? a : 2.0 * a;
        }
    } else {
        for (int k = 0; k < n / 2; k++) {
            double sr = 0.0, si = 0.0, step = 2.0 * M_PI * k / n;
            double c1 = cos(step), s1 = sin(step), c = 1.0, s = 0.0;   /* e^(-j step i), turned one step a sample */
            for (int i = 0; i < n; i++) {
                sr += re[i] * c; si -= re[i] * s;
                double t = c * c1 - s * s1; s = s * c1 + c * s1; c = t;
            }
            double a = sqrt(sr * sr + si * si) / gain;
            out[k] = (k == 0) ? a : 2.0 * a;
        }
    }
    free(re); free(im);
}

static double mean_of(const double *x, int n) { double s = 0; for (int i = 0; i < n; i++) s += x[i]; return n ? s / n : 0.0; }
static double rms_of(const double *x, int n) { double s = 0; for (int i = 0; i < n; i++) s += x[i] * x[i]; return n ? sqrt(s / n) : 0.0; }

/* Frequency (cycles a sample) of x from its rising zero crossings after the mean is taken off; 0 when fewer than two. */
static double crossing_frequency(const double *x, int n)
{
    double m = mean_of(x, n), first = -1, last = -1; int count = 0;
    for (int i = 1; i < n; i++) {
        double a = x[i - 1] - m, b = x[i] - m;
        if (a < 0 && b >= 0) {
            double t = (i - 1) + a / (a - b);
            if (first < 0) first = t;
            last = t; count++;
        }
    }
    return (count >= 2 && last > first) ? (count - 1) / (last - first) : 0.0;
}

/* Phasor (peak amplitude, radians) of x at f cycles a sample, over the whole cycles the record holds. */
static void phasor(const double *x, int n, double f, double *amp, double *ang)
{
    int len = n;
    if (f > 0) { int cycles = (int)floor(n * f + 1e-9); if (cycles >= 1) len = (int)floor(cycles / f + 0.5); if (len > n || len < 2) len = n; }
    double re = 0, im = 0;
    for (int i = 0; i < len; i++) { re += x[i] * cos(2 * M_PI * f * i); im -= x[i] * sin(2 * M_PI * f * i); }
    *amp = 2.0 * sqrt(re * re + im * im) / len;
    *ang = atan2(im, re);
}

/* ---------- entry points of modCalc ---------- */

/* Takes the mean off cnt values in place; returns the mean taken off. */
double RemoveDC(double *arr, int cnt)
{
    double m = mean_of(arr, cnt);
    for (int i = 0; i < cnt; i++) arr[i] -= m;
    return m;
}

/* Root mean square of cnt values (the mean is not taken off). */
double CalculateRMS(double *arr, int cnt) { return rms_of(arr, cnt); }

/* The frequency of arr (count values sampled at freqHz samples a second), from its zero crossings:
 * written to arr2[0] in hertz, and returned rounded to whole hertz. */
int MeasureFreq(double *arr, double *arr2, int count, double freqHz)
{
    double f = crossing_frequency(arr, count) * freqHz;
    arr2[0] = f;
    return (int)floor(f + 0.5);
}

/* The phase (degrees, -180..180) by which arr2 lags arr at freqHz cycles a sample, over one period
 * of that frequency (1/freqHz values of each). */
double MeasurePhase(double *arr, double *arr2, double freqHz)
{
    if (freqHz <= 0) return 0;
    int n = (int)floor(1.0 / freqHz + 0.5);
    double a1, p1, a2, p2;
    phasor(arr, n, freqHz, &a1, &p1);
    phasor(arr2, n, freqHz, &a2, &p2);
    double d = (p1 - p2) * 180.0 / M_PI;
    while (d > 180) d -= 360;
    while (d <= -180) d += 360;
    return d;
}

/* Replaces the first cnt/2 of cnt values with their single-sided amplitude spectrum (window
 * Windowf); returns the largest line above DC (0 when there is none). */
double CalculateFFT(double *arr, int cnt, short Windowf)
{
    if (cnt < 2) return 0;
    double *spec = (double *)malloc(sizeof(double) * (size_t)(cnt / 2));
    amplitude_spectrum(arr, cnt, Windowf, spec);
    double peak = 0;
    for (int k = 0; k < cnt / 2; k++) { arr[k] = spec[k]; if (k > 0 && spec[k] > peak) peak = spec[k]; }
    free(spec);
    return peak;
}

/* ---------- three-phase helpers ---------- */

typedef struct { double re, im; } cplx;
static cplx polar(double a, double t) { cplx c = { a * cos(t), a * sin(t) }; return c; }
static cplx cadd(cplx a, cplx b) { cplx c = { a.re + b.re, a.im + b.im }; return c; }
static cplx cmul(cplx a, cplx b) { cplx c = { a.re * b.re - a.im * b.im, a.re * b.im + a.im * b.re }; return c; }
static cplx cdiv(cplx a, cplx b) { double d = b.re * b.re + b.im * b.im; cplx c = { 0, 0 }; if (d > 0) { c.re = (a.re * b.re + a.im * b.im) / d; c.im = (a.im * b.re - a.re * b.im) / d; } return c; }
static cplx cscale(cplx a, double s) { cplx c = { a.re * s, a.im * s }; return c; }
static double cabs_(cplx a) { return sqrt(a.re * a.re + a.im * a.im); }
static double cang(cplx a) { return atan2(a.im, a.re) * 180.0 / M_PI; }

/* Largest deviation from the average, in percent of the average (NEMA unbalance). */
static double imbalance(double a, double b, double c)
{
    double avg = (a + b + c) / 3.0;
    if (avg == 0) return 0;
    double d = fabs(a - avg);
    if (fabs(b - avg) > d) d = fabs(b - avg);
    if (fabs(c - avg) > d) d = fabs(c - avg);
    return d / avg * 100.0;
}

/* Symmetrical components (zero, positive, negative) of three phasors; seq 1 is the reversed (ACB) rotation. */
static void sequence(cplx a, cplx b, cplx c, int seq, cplx *zero, cplx *pos, cplx *neg)
{
    if (seq == 1) { cplx t = b; b = c; c = t; }
    cplx op = polar(1, 2 * M_PI / 3), op2 = polar(1, 4 * M_PI / 3);
    *zero = cscale(cadd(cadd(a, b), c), 1.0 / 3);
    *pos = cscale(cadd(cadd(a, cmul(op, b)), cmul(op2, c)), 1.0 / 3);
    *neg = cscale(cadd(cadd(a, cmul(op2, b)), cmul(op, c)), 1.0 / 3);
}

/* Linear interpolation in a table of (x, y) points, held at the ends. */
static double table(const double *xs, const double *ys, int n, double x)
{
    if (x <= xs[0]) return ys[0];
    for (int i = 1; i < n; i++) if (x <= xs[i]) return ys[i - 1] + (ys[i] - ys[i - 1]) * (x - xs[i - 1]) / (xs[i] - xs[i - 1]);
    return ys[n - 1];
}

typedef struct { double fund, tot, crest, thd, amp, ang; } channel_stats;

/* RMS, fundamental, crest factor and THD of one channel, with the fundamental at f cycles a sample. */
static channel_stats stats(const double *x, int n, double f, double *harm_voltage_factor)
{
    channel_stats s; double peak = 0, h2 = 0, hvf = 0;
    for (int i = 0; i < n; i++) if (fabs(x[i]) > peak) peak = fabs(x[i]);
    s.tot = rms_of(x, n);
    if (f <= 0) { s.amp = 0; s.ang = 0; s.fund = 0; s.crest = s.tot > 0 ? peak / s.tot : 0; s.thd = 0; if (harm_voltage_factor) *harm_voltage_factor = 0; return s; }
    phasor(x, n, f, &s.amp, &s.ang);
    s.fund = s.amp / sqrt(2.0);
    s.crest = s.tot > 0 ? peak / s.tot : 0;
    for (int h = 2; f > 0 && h * f < 0.5 && h <= 50; h++) {
        double a, t; phasor(x, n, h * f, &a, &t);
        h2 += a * a;
        if (h % 2 == 1 && h % 3 != 0 && s.amp > 0) hvf += (a / s.amp) * (a / s.amp) / h;
    }
    s.thd = s.amp > 0 ? sqrt(h2) / s.amp * 100.0 : 0;
    if (harm_voltage_factor) *harm_voltage_factor = sqrt(hvf);
    return s;
}

/* The power results (chart type 14) into r[0..113] from six interleaved channels. */
static int power_results(const double *raw, double *r, int seq, int config, int missing, int n, double fs, int w, int dc)
{
    double *ch[6];
    for (int c = 0; c < 6; c++) { ch[c] = (double *)malloc(sizeof(double) * (size_t)n); for (int i = 0; i < n; i++) ch[c][i] = raw[i * 6 + c]; }
    double *v[3] = { ch[0], ch[2], ch[4] }, *cur[3] = { ch[1], ch[3], ch[5] };
    if (!dc) for (int c = 0; c < 6; c++) RemoveDC(ch[c], n);   /* a DC test (power type 2) keeps its levels */
    if (missing >= 1 && missing <= 3) {                 /* a missing current is the negative sum of the others */
        int k = missing - 1;
        for (int i = 0; i < n; i++) cur[k][i] = -(cur[(k + 1) % 3][i] + cur[(k + 2) % 3][i]);
    }
    if (config != 0 && !dc) {                           /* single phase: only phase 1 is wired; a DC test (the DC
                                                           auto's, 019 RunDCAutoTest) keeps its I2, read by its window */
        for (int i = 0; i < n; i++) { v[1][i] = v[2][i] = 0; cur[1][i] = cur[2][i] = 0; }
    }
    double f = dc ? 0 : crossing_frequency(v[0], n);
    if (f == 0 && !dc) f = crossing_frequency(cur[0], n);
    double *ll[3];
    for (int p = 0; p < 3; p++) { ll[p] = (double *)malloc(sizeof(double) * (size_t)n); for (int i = 0; i < n; i++) ll[p][i] = v[p][i] - v[(p + 1) % 3][i]; }

    memset(r, 0, sizeof(double) * RESULT_SLOTS);
    channel_stats sll[3], sln[3], si[3]; double hvf[3];
    for (int p = 0; p < 3; p++) {
        sll[p] = stats(ll[p], n, f, &hvf[p]);
        sln[p] = stats(v[p], n, f, NULL);
        si[p] = stats(cur[p], n, f, NULL);
        r[0 + 4 * p] = sll[p].fund; r[1 + 4 * p] = sll[p].tot; r[2 + 4 * p] = sll[p].crest; r[3 + 4 * p] = sll[p].thd;
        r[17 + 4 * p] = sln[p].fund; r[18 + 4 * p] = sln[p].tot; r[19 + 4 * p] = sln[p].crest; r[20 + 4 * p] = sln[p].thd;
        r[31 + 4 * p] = si[p].fund; r[32 + 4 * p] = si[p].tot; r[33 + 4 * p] = si[p].crest; r[34 + 4 * p] = si[p].thd;
    }
    r[12] = (sll[0].fund + sll[1].fund + sll[2].fund) / 3; r[13] = imbalance(sll[0].fund, sll[1].fund, sll[2].fund);
    r[29] = (sln[0].fund + sln[1].fund + sln[2].fund) / 3; r[30] = imbalance(sln[0].fund, sln[1].fund, sln[2].fund);
    r[43] = (si[0].fund + si[1].fund + si[2].fund) / 3;   r[44] = (si[0].tot + si[1].tot + si[2].tot) / 3;
    r[47] = imbalance(si[0].fund, si[1].fund, si[2].fund);
    r[102] = (sll[0].tot + sll[1].tot + sll[2].tot) / 3; r[103] = imbalance(sll[0].tot, sll[1].tot, sll[2].tot);
    r[104] = (sln[0].tot + sln[1].tot + sln[2].tot) / 3; r[105] = imbalance(sln[0].tot, sln[1].tot, sln[2].tot);
    r[106] = imbalance(si[0].tot, si[1].tot, si[2].tot);

    /* Harmonic voltage factor (NEMA MG 1) and the derating factors it and the voltage unbalance call for
     * (MG 1 curves, as fractions; 019 turns them into percent). */
    r[14] = (hvf[0] + hvf[1] + hvf[2]) / 3;
    static const double ub_x[] = { 0, 1, 2, 3, 4, 5 }, ub_y[] = { 1.0, 1.0, 0.96, 0.90, 0.83, 0.76 };
    static const double hv_x[] = { 0, 0.02, 0.04, 0.06, 0.08, 0.10, 0.12 }, hv_y[] = { 1.0, 1.0, 0.97, 0.93, 0.88, 0.83, 0.78 };
    r[15] = table(ub_x, ub_y, 6, r[13]);
    r[16] = table(hv_x, hv_y, 7, r[14]);

    /* Symmetrical components of the fundamentals (RMS). */
    cplx pll[3], pln[3], pi[3], z0, zp, zn;
    for (int p = 0; p < 3; p++) { pll[p] = polar(sll[p].fund, sll[p].ang); pln[p] = polar(sln[p].fund, sln[p].ang); pi[p] = polar(si[p].fund, si[p].ang); }
    sequence(pll[0], pll[1], pll[2], seq, &z0, &zp, &zn); r[48] = cabs_(zp); r[49] = cabs_(zn); r[50] = cabs_(z0);
    cplx v0, vp, vn; sequence(pln[0], pln[1], pln[2], seq, &v0, &vp, &vn); r[51] = cabs_(vp); r[52] = cabs_(vn); r[53] = cabs_(v0);
    cplx i0, ip, in_; sequence(pi[0], pi[1], pi[2], seq, &i0, &ip, &in_); r[54] = cabs_(ip); r[55] = cabs_(in_); r[56] = cabs_(i0);

    /* Power per phase (kW, kVAR, kVA, PF) from the line-to-neutral voltages and the currents. */
    double kw_t = 0, kvar_t = 0, kva_t = 0;
    for (int p = 0; p < 3; p++) {
        double pw = 0; for (int i = 0; i < n; i++) pw += v[p][i] * cur[p][i];
        pw = n ? pw / n / 1000.0 : 0;
        double kva = sln[p].tot * si[p].tot / 1000.0;
        double q = kva * kva - pw * pw; q = q > 0 ? sqrt(q) : 0;
        if (sin(sln[p].ang - si[p].ang) < 0) q = -q;      /* current leading: capacitive */
        r[57 + 4 * p] = pw; r[58 + 4 * p] = q; r[59 + 4 * p] = kva; r[60 + 4 * p] = kva > 0 ? pw / kva : 0;
        kw_t += pw; kvar_t += q; kva_t += kva;
    }
    r[69] = kw_t; r[70] = kvar_t; r[71] = kva_t; r[72] = kva_t > 0 ? kw_t / kva_t : 0;
    {   /* positive-sequence power */
        cplx s = cmul(vp, (cplx){ ip.re, -ip.im }); s = cscale(s, 3.0 / 1000.0);
        r[73] = s.re; r[74] = s.im; r[75] = cabs_(s); r[76] = r[75] > 0 ? s.re / r[75] : 0;
    }
    /* Impedance per phase and of the sequences (self: V over I of the same sequence; mutual: positive-sequence
     * voltage over negative-sequence current and so on). */
    double zm[3];
    for (int p = 0; p < 3; p++) {
        cplx z = cdiv(pln[p], pi[p]); zm[p] = cabs_(z);
        r[80 + 3 * p] = z.re; r[81 + 3 * p] = zm[p]; r[82 + 3 * p] = cang(z);
    }
    cplx s0 = cdiv(v0, i0), sp = cdiv(vp, ip), sn = cdiv(vn, in_), m0 = cdiv(v0, ip), mp = cdiv(vp, in_), mn = cdiv(vn, ip);
    r[89] = cabs_(s0); r[90] = cang(s0); r[91] = cabs_(m0); r[92] = cang(m0);
    r[93] = cabs_(sp); r[94] = cang(sp); r[95] = cabs_(mp); r[96] = cang(mp);
    r[97] = cabs_(sn); r[98] = cang(sn); r[99] = cabs_(mn); r[100] = cang(mn);
    r[101] = imbalance(zm[0], zm[1], zm[2]);

    /* The largest current line above DC of each phase and its frequency (hertz). */
    for (int p = 0; p < 3; p++) {
        double *spec = (double *)malloc(sizeof(double) * (size_t)(n / 2 + 1));
        amplitude_spectrum(cur[p], n, w, spec);
        int best = 1; for (int k = 1; k < n / 2; k++) if (spec[k] > spec[best]) best = k;
        r[108 + p] = n / 2 > 1 ? spec[best] : 0; r[111 + p] = n / 2 > 1 ? best * fs / n : 0;
        free(spec);
    }
    for (int c = 0; c < 6; c++) free(ch[c]);
    for (int p = 0; p < 3; p++) free(ll[p]);
    return 1;
}

/* Channel c of a power capture in the order the V/C windows read: V1, I1, V2, I2, V3, I3, V1-2, V2-3, V3-1. */
static void vc_channel(const double *arr, int n, int c, double *x)
{
    for (int i = 0; i < n; i++)
        x[i] = c < 6 ? arr[i * 6 + c] : arr[i * 6 + 2 * (c - 6)] - arr[i * 6 + 2 * ((c - 5) % 3)];
}

/* Harmonic h of x at the fundamental f (cycles a sample): peak amplitude and angle; order 0 is the mean;
 * 0 at or past half the sampling rate. */
static void harmonic(const double *x, int n, double f, int h, double *amp, double *ang)
{
    *amp = 0; *ang = 0;
    if (h == 0) *amp = mean_of(x, n);
    else if (f > 0 && h * f < 0.5) phasor(x, n, h * f, amp, ang);
}

/* The power calculations of a capture (six interleaved channels, NumSamples samples at SampFreq).
 * Chart type 14 fills the power results (the ClsVariableType slots; for a DC test, PowerType 2, the levels
 * are kept and there is no fundamental); chart type 1 gives the
 * time domain of the nine V/C channels (vc_channel's order, nine values a sample for the first 2048 samples: the
 * power and DC power time-domain windows and the report's power chart read 512 * 36 values); chart type 15 the
 * per-phase instantaneous power (kW, 3 values a sample: the Instantaneous Power window); chart type 2 the spectrum (peak amplitudes) of the nine V/C channels (nine values a line, in
 * vc_channel's order, lines 0..NumSamples/2-1: the V/C FFT window and its waterfalls); chart type 3 their
 * harmonics (RMS, nine values an order, orders 0..50: the V/C Harmonics window); chart type 5 each phase's
 * power at the harmonic orders 0..24 (kW, three values an order: the Power Harmonics window); chart type 4 the spectrum of each phase's instantaneous power (kW, three values a line:
 * phases 1-3, lines 0..NumSamples/2-1, as the Power FFT window and its waterfall read them); chart type 16
 * the fundamental phasors (RMS, degrees) of V1, V2, V3, I1, I2, I3 (12 values). Any other chart type is not
 * calculated (returns 0). */
int CalcPowerItems(double *arr, double *arr2, int ChartType, short PhaseSeq, short PhaseConfig, int missingCurrent,
                   int NumSamples, float SampFreq, short Windowf, short PowerType, short TechType)
{
    int n = NumSamples;
    if (n < 2 || SampFreq <= 0) return 0;
    switch (ChartType) {
    case 14:
        return power_results(arr, arr2, PhaseSeq, PhaseConfig, missingCurrent, n, SampFreq, Windowf, PowerType == 2);
    case 1:
        for (int i = 0; i < n && i < 2048; i++)
            for (int c = 0; c < 9; c++)
                arr2[i * 9 + c] = c < 6 ? arr[i * 6 + c] : arr[i * 6 + 2 * (c - 6)] - arr[i * 6 + 2 * ((c - 5) % 3)];
        return 1;
    case 15:
        for (int i = 0; i < n; i++)
            for (int p = 0; p < 3; p++)
                arr2[i * 3 + p] = arr[i * 6 + 2 * p] * arr[i * 6 + 2 * p + 1] / 1000.0;
        return 1;
    case 4: {
        double *x = (double *)malloc(sizeof(double) * (size_t)n), *spec = (double *)malloc(sizeof(double) * (size_t)(n / 2));
        for (int p = 0; p < 3; p++) {
            for (int i = 0; i < n; i++) x[i] = arr[i * 6 + 2 * p] * arr[i * 6 + 2 * p + 1] / 1000.0;
            amplitude_spectrum(x, n, Windowf, spec);
            for (int k = 0; k < n / 2; k++) arr2[k * 3 + p] = spec[k];
        }
        free(x); free(spec);
        return 1;
    }
    case 2:
    case 3:
    case 5: {
        double *x = (double *)malloc(sizeof(double) * (size_t)n), *y = (double *)malloc(sizeof(double) * (size_t)n);
        vc_channel(arr, n, 0, x);
        double f = crossing_frequency(x, n), a, t, b, u;
        for (int c = 0; c < (ChartType == 5 ? 3 : 9); c++) {
            vc_channel(arr, n, ChartType == 5 ? 2 * c : c, x);
            if (ChartType == 2) {
                amplitude_spectrum(x, n, Windowf, y);
                for (int k = 0; k < n / 2; k++) arr2[k * 9 + c] = y[k];
            } else if (ChartType == 3) {
                for (int h = 0; h <= 50; h++) { harmonic(x, n, f, h, &a, &t); arr2[h * 9 + c] = h ? a / sqrt(2.0) : a; }
            } else {
                vc_channel(arr, n, 2 * c + 1, y);
                for (int h = 0; h <= 24; h++) {
                    harmonic(x, n, f, h, &a, &t); harmonic(y, n, f, h, &b, &u);
                    arr2[h * 3 + c] = (h ? a * b / 2 * cos(t - u) : a * b) / 1000.0;
                }
            }
        }
        free(x); free(y);
        return 1;
    }
    case 16: {
        double *x = (double *)malloc(sizeof(double) * (size_t)n);
        for (int i = 0; i < n; i++) x[i] = arr[i * 6];
        double f = crossing_frequency(x, n);
        int order[6] = { 0, 2, 4, 1, 3, 5 };
        for (int c = 0; c < 6; c++) {
            double a, t;
            for (int i = 0; i < n; i++) x[i] = arr[i * 6 + order[c]];
            RemoveDC(x, n);
            phasor(x, n, f, &a, &t);
            arr2[2 * c] = a / sqrt(2.0); arr2[2 * c + 1] = t * 180.0 / M_PI;
        }
        free(x);
        return 1;
    }
    default:
        return 0;
    }
}

/* The current results of a three-channel capture (I1, I2, I3 interleaved): total RMS of each phase
 * (slots 32, 36, 40), their average (44) and unbalance (106). Returns the load variation, the largest
 * deviation of a cycle's RMS from the average in percent of it, taken on phase 1 over cycles of its
 * fundamental. A steady load still returns a positive value (the smallest one): the callers read 0 as
 * a failed calculation. */
double CalcCurrentTD(double *arr, double *arr2, int NumSamples, short PowerType)
{
    int n = NumSamples;
    if (n < 2) return 0;
    double *x[3], tot[3];
    for (int p = 0; p < 3; p++) {
        x[p] = (double *)malloc(sizeof(double) * (size_t)n);
        for (int i = 0; i < n; i++) x[p][i] = arr[i * 3 + p];
        if (PowerType != 2) RemoveDC(x[p], n);             /* DC tests keep the DC level */
        tot[p] = rms_of(x[p], n);
    }
    arr2[32] = tot[0]; arr2[36] = tot[1]; arr2[40] = tot[2];
    arr2[44] = (tot[0] + tot[1] + tot[2]) / 3;
    arr2[106] = imbalance(tot[0], tot[1], tot[2]);
    double variation = 0, f = crossing_frequency(x[0], n);
    if (f > 0) {
        int period = (int)floor(1.0 / f + 0.5), cycles = period > 0 ? n / period : 0;
        double avg = tot[0];
        for (int c = 0; c < cycles && avg > 0; c++) {
            double d = fabs(rms_of(x[0] + c * period, period) - avg) / avg * 100.0;
            if (d > variation) variation = d;
        }
    }
    for (int p = 0; p < 3; p++) free(x[p]);
    if (tot[0] + tot[1] + tot[2] == 0) return 0;
    return variation > 0 ? variation : 2.2250738585072014e-308;
}

/* The current spectra of a three-channel capture (window windowFunction): the largest line above DC of
 * each phase (slots 108..110) and its frequency in hertz (111..113). */
int CalcCurrentFFT(double *arr, double *arr2, int NumSamples, short windowFunction, float samplingFreq, short PowerType)
{
    int n = NumSamples;
    if (n < 4 || samplingFreq <= 0) return 0;
    double *x = (double *)malloc(sizeof(double) * (size_t)n), *spec = (double *)malloc(sizeof(double) * (size_t)(n / 2));
    for (int p = 0; p < 3; p++) {
        for (int i = 0; i < n; i++) x[i] = arr[i * 3 + p];
        amplitude_spectrum(x, n, windowFunction, spec);
        int best = 1; for (int k = 1; k < n / 2; k++) if (spec[k] > spec[best]) best = k;
        arr2[108 + p] = spec[best]; arr2[111 + p] = best * samplingFreq / n;
    }
    free(x); free(spec);
    return 1;
}
