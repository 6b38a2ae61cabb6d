/* Stand-in for the native pyrometer driver C:\Windows\System32\PYAPI64.dll / PYAPP64.dll.
   Mono maps both names to this library through <dllmap> in DALDATOR.API.dll.config.
   It is a small device host: a few simulated pyrometers on serial port names, each with its
   parameters kept in memory. Reads and writes go by port, device address, baud rate and sensor
   address; the last error of every call is kept for ReadLastErrorMessage. */
#include <math.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>

/* ParameterProperty values (DALDATOR.API.Parameter.Parameter.ParameterProperty) */
enum { P_MSK = 1, P_NAM = 2, P_VAL = 4, P_MIN = 8, P_MAX = 16, P_UNI = 32, P_TYP = 64, P_FAC = 128,
       P_DIG = 256, P_SIG = 512, P_SUP = 2048, P_VIS = 4096, P_ENA = 8192, P_RDO = 16384,
       P_FNM = 32768, P_DES = 65536, P_DRV = 262144, P_HWN = 524288, P_DP = 1048576,
       P_FUN = 2097152, P_GRP = 4194304, P_MEA = 8388608, P_SEN = 16777216 };

/* error codes of API.Err */
enum { E_OK = 0, E_PORT_CLOSED = 10000, E_ITEM_NOT_FOUND = 10002, E_NO_DEVICE = 10004,
       E_NO_PORT = 10005, E_UNKNOWN_PARAM = 10007, E_TIME_OUT = 10013, E_CANCELED = 10025,
       E_RANGE = 10026, E_SENSOR = 10028, E_INPUT = 10029, E_READ_ONLY = 10038, E_BAD_ARG = 10070 };

static const struct { int code; const char *msg; } messages[] = {
  {E_OK, ""}, {E_PORT_CLOSED, "port closed"}, {10001, "port already opened"},
  {E_ITEM_NOT_FOUND, "item not found"}, {E_NO_DEVICE, "no device found"}, {E_NO_PORT, "no port found"},
  {E_UNKNOWN_PARAM, "unknown parameter"}, {E_TIME_OUT, "time out"}, {E_CANCELED, "canceled"},
  {E_RANGE, "value out of range"}, {E_SENSOR, "sensor not found"}, {E_INPUT, "bad input value"},
  {E_READ_ONLY, "parameter is read only"}, {E_BAD_ARG, "bad arguments"}};

enum { T_FLT, T_INT, T_STR };
enum { ON_DEV = 1, ON_SEN = 2 };   /* where a parameter lives on a multi-sensor device */

typedef struct {
  const char *name, *full, *desc, *group, *hw;
  int measurable, type, digits, readonly, where;
  double step, min, max, def;
  const char *unit;
  const char *items[9];            /* masked texts of a list parameter */
} Param;

/* Presenting a parameter lists every step from min to max: temp steps by 1, not 0.1 (25,001 entries took seconds). */
static const Param params[] = {
  {"temp", "temperature", "measured object temperature", "measurement", "ms", 1, T_FLT, 1, 1, ON_SEN, 1, 0, 2500, 0, "\xC2\xB0" "C", {0}},
  {"tint", "internal temperature", "temperature inside the device", "measurement", "tm", 1, T_FLT, 1, 1, ON_DEV, 0.1, -20, 100, 0, "\xC2\xB0" "C", {0}},
  {"emi", "emissivity", "emissivity of the measured object", "settings", "em", 0, T_FLT, 3, 0, ON_SEN, 0.001, 0.1, 1, 1, "", {0}},
  {"trans", "transmittance", "transmittance of a window in the optical path", "settings", "et", 0, T_FLT, 3, 0, ON_SEN, 0.001, 0.1, 1, 1, "", {0}},
  {"t90", "response time", "response time t90 of the measured value", "settings", "ez", 0, T_INT, 0, 0, ON_SEN, 1, 0, 5, 0, "", {"min", "0.01 s", "0.05 s", "0.25 s", "1 s", "3 s", 0}},
  {"start", "range start", "start of the temperature sub range", "range", "m1", 0, T_FLT, 0, 0, ON_SEN, 1, 0, 2500, 300, "\xC2\xB0" "C", {0}},
  {"end", "range end", "end of the temperature sub range", "range", "m2", 0, T_FLT, 0, 0, ON_SEN, 1, 0, 2500, 1400, "\xC2\xB0" "C", {0}},
  {"unit", "temperature unit", "unit of all temperatures", "settings", "fh", 0, T_INT, 0, 0, ON_DEV, 1, 0, 1, 0, "", {"\xC2\xB0" "C", "\xC2\xB0" "F", 0}},
  {"devadr", "device address", "bus address of the device", "interface", "ga", 0, T_INT, 0, 0, ON_DEV, 1, 0, 97, 0, "", {0}},
  {"baud", "baud rate", "baud rate of the serial interface", "interface", "br", 0, T_INT, 0, 0, ON_DEV, 1, 0, 4, 4, "", {"1200", "2400", "4800", "9600", "19200", 0}},
  {"name", "name", "name of the measuring point", "interface", "na", 0, T_STR, 0, 0, ON_DEV | ON_SEN, 0, 0, 0, 0, "", {0}},
};
#define NPARAM ((int)(sizeof params / sizeof params[0]))
static const int bauds[] = {1200, 2400, 4800, 9600, 19200};

typedef struct { char adr[16]; double val[NPARAM]; char name[48]; } Unit;   /* device or sensor */
typedef struct {
  const char *port; Unit dev; int sencnt; Unit sen[2];
  const char *model; int sn; int article; float fw;
} Device;

static const char *ports[] = {"COM1", "COM2", "COM3"};
#define NPORT 3
static int opened[NPORT];
static Device devices[3];
static int ndev, ready;
static int lasterr;
static char lastnum[16];
static __thread char out[512];

static void unit_init(Unit *u, const char *adr, const char *name) {
  snprintf(u->adr, sizeof u->adr, "%s", adr);
  snprintf(u->name, sizeof u->name, "%s", name);
  for (int i = 0; i < NPARAM; i++) u->val[i] = params[i].def;
}
static void add(const char *port, int adr, int baudidx, const char *model, int sn, int article, float fw, int sencnt) {
  Device *d = &devices[ndev++];
  char a[8];
  snprintf(a, sizeof a, "%02d", adr);
  d->port = port; d->model = model; d->sn = sn; d->article = article; d->fw = fw; d->sencnt = sencnt;
  unit_init(&d->dev, a, model);
  d->dev.val[8] = adr; d->dev.val[9] = baudidx;
  for (int s = 0; s < sencnt; s++) {
    char sa[16], nm[48];
    snprintf(sa, sizeof sa, "S%d", s + 1);
    snprintf(nm, sizeof nm, "%s sensor %d", model, s + 1);
    unit_init(&d->sen[s], sa, nm);
  }
}
static void init(void) {
  if (ready) return;
  ready = 1;
  add("COM1", 0, 4, "PYRO 10", 10234, 0x3A10, 1.2f, 0);
  add("COM1", 1, 4, "PYRO 20M", 20511, 0x3B20, 2.1f, 2);
  add("COM2", 5, 3, "PYRO 11", 11007, 0x3A11, 1.3f, 0);
}
static const char *fail(int code, const char *text) { lasterr = code; return text; }
static int port_index(const char *p) {
  for (int i = 0; i < NPORT; i++) if (p && strcmp(p, ports[i]) == 0) return i;
  return -1;
}
static int param_index(const char *n) {
  for (int i = 0; i < NPARAM; i++) if (n && strcmp(n, params[i].name) == 0) return i;
  return -1;
}
static Device *find_device(const char *port, const char *adr, int baud) {
  for (int i = 0; i < ndev; i++) {
    Device *d = &devices[i];
    if (strcmp(d->port, port) == 0 && strcmp(d->dev.adr, adr) == 0 && (baud <= 0 || bauds[(int)d->dev.val[9]] == baud)) return d;
  }
  return NULL;
}
static int nitems(const Param *p) { int n = 0; while (n < 9 && p->items[n]) n++; return n; }

/* the live values: a slow sine per device and sensor, in the unit the device is set to */
static double live(Device *d, int sensor, int k) {
  struct timespec ts;
  clock_gettime(CLOCK_MONOTONIC, &ts);
  double t = ts.tv_sec + ts.tv_nsec / 1e9;
  double c = k == 0 ? 800 + 100 * (d - devices) + 25 * sensor + 50 * sin(2 * M_PI * t / 20.0)
                    : 35 + 2 * sin(2 * M_PI * t / 60.0);
  return d->dev.val[7] == 1 ? c * 9 / 5 + 32 : c;
}

static const char *fmt_num(const Param *p, double v) {
  snprintf(out, sizeof out, "%.*f", p->type == T_FLT ? p->digits : 0, v);
  return out;
}
static const char *fmt_masked(const Param *p, double v, Unit *u) {
  if (p->type == T_STR) return u->name;
  int n = nitems(p);
  if (n) { int i = (int)v; return i >= 0 && i < n ? p->items[i] : ""; }
  if (strcmp(p->name, "devadr") == 0) { snprintf(out, sizeof out, "%02d", (int)v); return out; }
  return fmt_num(p, v);
}

/* ---- configuration (API.Cfg) ---- */
typedef struct { void *onreload; int64_t debugcmd; } Configuration;
static Configuration config;
int PYAPI_GetCfg(Configuration *c) { *c = config; return 0; }
int PYAPI_SetCfg(Configuration c) { config = c; return 0; }

/* ---- errors (API.Err) ---- */
const char *ReadErrorShortMessage(int64_t code) {
  for (size_t i = 0; i < sizeof messages / sizeof messages[0]; i++) if (messages[i].code == code) return messages[i].msg;
  snprintf(out, sizeof out, "error %lld", (long long)code);
  return out;
}
const char *ReadLastErrorMessage(void) { return ReadErrorShortMessage(lasterr); }
const char *ReadLastErrorNumber(void) { snprintf(lastnum, sizeof lastnum, "%d", lasterr); return lastnum; }

/* ---- ports (API.Port) ---- */
int PYAPI_ReadAvailablePortCount(int porttype) { (void)porttype; return NPORT; }
const char *PYAPI_ReadAvailablePortByIndex(int index, int porttype) {
  (void)porttype;
  return index >= 0 && index < NPORT ? ports[index] : fail(E_NO_PORT, "");
}
int PYAPI_OpenPort(const char *port) {
  int i = port_index(port);
  if (i < 0) return lasterr = E_NO_PORT;
  opened[i] = 1;
  return lasterr = E_OK;
}
int PYAPI_ClosePort(const char *port) {
  int i = port_index(port);
  if (i < 0) return lasterr = E_NO_PORT;
  opened[i] = 0;
  return lasterr = E_OK;
}
int PYAPI_PortOpened(const char *port) { int i = port_index(port); return i >= 0 && opened[i]; }

/* ---- discovery (API.Discover): "adr|baud|sencnt|name|id|fw|st|su|sc|in|sn|bn" ---- */
const char *PYAPI_DiscoverDevice(const char *port, int index) {
  init();
  int p = port_index(port);
  if (p < 0) return fail(E_NO_PORT, "");
  if (!opened[p]) return fail(E_PORT_CLOSED, "");
  for (int i = 0; i < ndev; i++) {
    Device *d = &devices[i];
    if (strcmp(d->port, port) != 0 || index-- > 0) continue;
    lasterr = E_OK;
    snprintf(out, sizeof out, "%s|%d|%d|%s|%d|%.1f|0|0|%d|0|%d|%d", d->dev.adr, bauds[(int)d->dev.val[9]], d->sencnt,
             d->dev.name, 81, d->fw, d->sencnt ? 2 : 1, d->sn, d->article);
    return out;
  }
  return fail(E_NO_DEVICE, "");
}
const char *PYAPI_DiscoverSensor(const char *port, const char *adr, int baud, int index) {
  init();
  Device *d = find_device(port, adr, baud);
  if (!d) return fail(E_NO_DEVICE, "");
  if (index < 0 || index >= d->sencnt) return fail(E_SENSOR, "");
  lasterr = E_OK;
  snprintf(out, sizeof out, "%s|%s|%d|%.1f|0|0|0|0|%d|%d", d->sen[index].adr, d->sen[index].name, 81, d->fw, d->sn * 10 + index + 1, d->article);
  return out;
}

/* ---- parameter list (API.Parameter, by index) ---- */
int PYAPI_ReadParamCount(void) { return NPARAM; }
const char *PYAPI_ReadParamByIndex(int index, int prop) {
  if (index < 0 || index >= NPARAM) return fail(E_ITEM_NOT_FOUND, "");
  const Param *p = &params[index];
  lasterr = E_OK;
  switch (prop) {
    case P_NAM: return p->name;
    case P_FNM: return p->full;
    case P_DES: return p->desc;
    case P_GRP: return p->group;
    case P_MEA: return p->measurable ? "True" : "False";
    case P_FUN: return "";
  }
  return fail(E_BAD_ARG, "ARGS??");
}
const char *PYAPI_ReadForbiddenParameter(int index) { (void)index; return ""; }

/* the unit (device or sensor) a setting names, or NULL with the error set */
static Unit *target(const char *port, const char *adr, int baud, const char *senadr, Device **dev) {
  init();
  int p = port_index(port);
  if (p < 0) { lasterr = E_NO_PORT; return NULL; }
  /* reads and writes by settings open a closed port on demand: 019 opens ports itself only to
     keep them open (a configuration loaded without that connects its devices through here) */
  opened[p] = 1;
  Device *d = find_device(port, adr ? adr : "", baud);
  if (!d) { lasterr = E_TIME_OUT; return NULL; }
  *dev = d;
  if (!senadr || !*senadr) return &d->dev;
  for (int s = 0; s < d->sencnt; s++) if (strcmp(d->sen[s].adr, senadr) == 0) return &d->sen[s];
  lasterr = E_SENSOR;
  return NULL;
}
static int supported(Device *d, Unit *u, const Param *p) {
  if (d->sencnt == 0) return 1;
  return (u == &d->dev) ? (p->where & ON_DEV) != 0 : (p->where & ON_SEN) != 0;
}
static double value_of(Device *d, Unit *u, int k) {
  if (k == 0) return live(d, u == &d->dev ? 0 : (int)(u - d->sen) + 1, 0);
  if (k == 1) return live(d, 0, 1);
  return u->val[k];
}

const char *PYAPI_ReadParamPropertyBySettings(int prop, int masked, const char *name, const char *port, const char *adr,
                                              int baud, const char *senadr) {
  Device *d = NULL;
  Unit *u = target(port, adr, baud, senadr, &d);
  if (!u) return prop == P_SUP && lasterr == E_TIME_OUT ? "tout" : lasterr == E_TIME_OUT ? "DRV?" : "ARGS??";
  int k = param_index(name);
  if (k < 0) return fail(E_UNKNOWN_PARAM, "ARGS??");
  const Param *p = &params[k];
  lasterr = E_OK;
  if (prop == P_SUP) return supported(d, u, p) ? "True" : "False";
  if (!supported(d, u, p)) return fail(E_ITEM_NOT_FOUND, "DRV?");
  int list = nitems(p) > 0;
  switch (prop) {
    case P_MSK: return list ? "True" : "False";
    case P_NAM: return p->name;
    case P_FNM: return p->full;
    case P_DES: return p->desc;
    case P_GRP: return p->group;
    case P_HWN: return p->hw;
    case P_FUN: return "";
    case P_DRV: return "1";
    case P_MEA: return p->measurable ? "True" : "False";
    case P_UNI: return (p->unit[0] && d->dev.val[7] == 1) ? "\xC2\xB0" "F" : p->unit;
    case P_TYP: return p->type == T_FLT ? "FLT" : p->type == T_INT ? "INT" : "STR";
    case P_FAC: return "1";
    case P_DIG: snprintf(out, sizeof out, "%d", p->digits); return out;
    case P_DP: snprintf(out, sizeof out, "%g", p->step); return out;
    case P_SIG: return p->min < 0 ? "True" : "False";
    case P_VIS: return "True";
    case P_ENA: return p->readonly ? "False" : "True";
    case P_RDO: return p->readonly ? "True" : "False";
    case P_SEN: return u->adr;
    case P_MIN: return p->type == T_STR ? "" : masked ? fmt_masked(p, p->min, u) : fmt_num(p, p->min);
    case P_MAX: return p->type == T_STR ? "" : masked ? fmt_masked(p, p->max, u) : fmt_num(p, p->max);
    case P_VAL: {
      double v = value_of(d, u, k);
      return p->type == T_STR ? u->name : masked ? fmt_masked(p, v, u) : fmt_num(p, v);
    }
  }
  return fail(E_BAD_ARG, "ARGS??");
}

const char *PYAPI_ReadParamMaskBySettings(const char *name, const char *val, const char *port, const char *adr, int baud,
                                          const char *senadr) {
  Device *d = NULL;
  Unit *u = target(port, adr, baud, senadr, &d);
  if (!u) return "DRV?";
  int k = param_index(name);
  if (k < 0) return fail(E_UNKNOWN_PARAM, "ARGS??");
  char *end;
  double v = strtod(val ? val : "", &end);
  if (end == val) return fail(E_INPUT, "ARGS??");
  lasterr = E_OK;
  return fmt_masked(&params[k], v, u);
}

/* Writes a value (masked text or unmasked number). Returns the value now held, read back. */
const char *PYAPI_WriteParamValBySettings(const char *name, const char *val, const char *port, const char *adr, int baud,
                                          const char *senadr, int masked) {
  Device *d = NULL;
  Unit *u = target(port, adr, baud, senadr, &d);
  if (!u) return "DRV?";
  int k = param_index(name);
  if (k < 0) return fail(E_UNKNOWN_PARAM, "ARGS??");
  const Param *p = &params[k];
  if (!supported(d, u, p)) return fail(E_ITEM_NOT_FOUND, "DRV?");
  int err = E_OK;
  if (p->readonly) err = E_READ_ONLY;
  else if (p->type == T_STR) snprintf(u->name, sizeof u->name, "%s", val ? val : "");
  else {
    double v = -1;
    int n = nitems(p), found = 0;
    if (masked && n) for (int i = 0; i < n; i++) if (strcmp(val, p->items[i]) == 0) { v = i; found = 1; }
    if (!found) {
      char *end;
      v = strtod(val ? val : "", &end);
      if (end == val || *end) err = E_INPUT;
    }
    if (!err && (v < p->min - 1e-9 || v > p->max + 1e-9)) err = E_RANGE;
    if (!err) {
      if (p->type == T_INT) v = (int)v;
      u->val[k] = v;
      if (k == 8) snprintf(d->dev.adr, sizeof d->dev.adr, "%02d", (int)v);
    }
  }
  if (k == 8 || k == 9) {         /* the device now answers under its new address or baud rate */
    lasterr = err;
    return masked ? fmt_masked(p, u->val[k], u) : fmt_num(p, u->val[k]);
  }
  const char *r = PYAPI_ReadParamPropertyBySettings(P_VAL, masked, name, port, adr, baud, senadr);
  lasterr = err;
  return r;
}

int PYAPI_IsPortBlocked(const char *port) { (void)port; return 0; }
