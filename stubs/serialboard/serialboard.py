#!/usr/bin/env python3
"""Stand-in for a fan-controller board on a serial line.

Offers a pseudo-terminal linked as COM9 (or the name given) in the current folder, which the
program opens as its COM port, and speaks the board's line protocol: a Firm line, parameter
(Prm) lines, Thm lines and Fan lines every cycle, and TestOn/TestOff answers. It takes SetPrm,
ExtThm, TestOn, Test and TestOff lines and answers from its changed state. Fan duty follows the
temperatures and parameters as the firmware computes it; tach follows the duty and the pulses
per turn.

Started as F2.00 or later it has six fans on four PWM outputs (fans 5 and 6 run on outputs 3 and
4), four internal and two external sensors, pulses per turn (FanPls), the Tfnc of sensors 5 and
6, and Thp readings (Thp1, Thp2 and a row of Thp3) that replace a sensor's temperature where its
ThmThp names one (1 = Thp1, 2 = Thp2, 3 + k = Thp3-k).

The tester types on standard input: "<sensor number> <degrees>", e.g. "1 55", to set a
temperature; "stall <fan number>" to stop a fan (its tach reads 0, its duty stays) and
"free <fan number>" to let it run again.
Usage: serialboard.py [link name] [firmware name] [first temperatures...]
"""
import os, select, sys, time, tty

link = sys.argv[1] if len(sys.argv) > 1 else "COM9"
firm = sys.argv[2] if len(sys.argv) > 2 else "F1.00"
full = float(firm.strip().lstrip("Ff") or 0) >= 2.0
FANS, PWMS, THMS = (6, 4, 6) if full else (4, 4, 4)
temps = [float(t) for t in sys.argv[3:]] + [30.0] * THMS
temps = temps[:THMS]
prm = {"Tmin": [30] * PWMS, "Tmax": [50] * PWMS, "Tstop": [25] * PWMS, "Dmin": [30] * PWMS,
       "Dmax": [100] * PWMS, "Dman": [50] * PWMS, "FanThm": [1] * PWMS, "FanMan": [0] * PWMS}
names = {"FanNam": ["Fan%d" % (i + 1) for i in range(FANS)], "ThmNam": ["Thm%d" % (i + 1) for i in range(THMS)]}
pls, thmthp = [2] * FANS, [0] * THMS
tfnc = {5: [0] * 8, 6: [0] * 8}
thp, thp3 = [24.0, 26.0], [20.0 + k / 2 for k in range(8)]
duty = [0.0] * FANS
stalled = set()
test = {"fan": 0, "duty": 0}

def reading(i):
    n = thmthp[i]
    if full and n in (1, 2):
        return thp[n - 1]
    if full and 3 <= n < 3 + len(thp3):
        return thp3[n - 3]
    return temps[i]

def compute():
    for i in range(FANS):
        if i >= PWMS:  # fans past the PWM outputs run on outputs 3 and 4
            duty[i] = duty[i - (FANS - PWMS)]
            continue
        t = max(reading(n) for n in range(THMS)) if prm["FanThm"][i] == 0 else reading(prm["FanThm"][i] - 1)
        if prm["FanMan"][i] == 1:
            duty[i] = prm["Dman"][i]
        elif t <= prm["Tstop"][i]:
            duty[i] = 0
        elif t < prm["Tmin"][i]:
            duty[i] = prm["Dmin"][i] if duty[i] > 0 else 0
        elif t > prm["Tmax"][i]:
            duty[i] = prm["Dmax"][i]
        else:
            duty[i] = (prm["Dmax"][i] - prm["Dmin"][i]) / (prm["Tmax"][i] - prm["Tmin"][i]) * (t - prm["Tmin"][i]) + prm["Dmin"][i]

def tach(i):
    d = test["duty"] if test["fan"] == i + 1 else duty[i]
    return 0 if i + 1 in stalled else int(3000 * d / 100 * 2 / pls[i])

def cycle():
    compute()
    lines = ["Prm,Firm," + firm]
    lines += ["Prm,%s,%s" % (k, ",".join(str(v) for v in vals)) for k, vals in prm.items()]
    if full:
        lines += ["Prm,FanPls," + ",".join(str(v) for v in pls), "Prm,ThmThp," + ",".join(str(v) for v in thmthp)]
        lines += ["Prm,Tfnc,%d,%s" % (bank, ",".join(str(v) for v in vals)) for bank, vals in tfnc.items()]
    lines += ["Prm,%s,%s" % (k, ",".join(vals)) for k, vals in names.items()]
    lines += ["Thm,%d,%s,%.1f" % (i + 1, names["ThmNam"][i], reading(i)) for i in range(THMS)]
    lines += ["Fan,%d,%s,%d,%.1f" % (i + 1, names["FanNam"][i], tach(i), duty[i]) for i in range(FANS)]
    if full:
        lines += ["Thp,Single,%d,%.1f" % (n + 1, v) for n, v in enumerate(thp)]
        lines += ["Thp,Array,0,0,%d,%s" % (len(thp3), ",".join("%.1f" % v for v in thp3)), "Thp,End"]
    return lines

def take(line):
    f = [x.strip() for x in line.split(",")]
    if f[0] == "SetPrm" and f[1] in prm:
        prm[f[1]] = [int(v) for v in f[2:2 + PWMS]]
    elif f[0] == "SetPrm" and f[1] == "FanPls" and full:
        pls[:] = [int(v) for v in f[2:2 + FANS]]
    elif f[0] == "SetPrm" and f[1] == "ThmThp" and full:
        thmthp[:] = [int(v) for v in f[2:2 + THMS]]
    elif f[0] == "SetPrm" and f[1] == "Tfnc" and full:
        tfnc[int(f[2])] = [int(v) for v in f[3:11]]
    elif f[0] == "SetPrm" and f[1] in names:
        names[f[1]] = f[2:2 + len(names[f[1]])]
    elif f[0] == "ExtThm":
        for i, v in enumerate(f[1:1 + THMS]):
            if int(v) != 0:
                temps[i] = float(v)
    elif f[0] == "TestOn":
        test.update(fan=int(f[1]), duty=0)
        return ["TestOn," + f[1]]
    elif f[0] == "Test" and int(f[1]) == test["fan"]:
        test["duty"] = int(f[2])
        return ["Fan,%s,%s,%d,%d" % (f[1], names["FanNam"][test["fan"] - 1], tach(test["fan"] - 1), test["duty"])]
    elif f[0] == "TestOff":
        fan, test["fan"] = test["fan"], 0
        return ["TestOff,%d" % fan]
    return []

master, slave = os.openpty()
tty.setraw(slave)
os.set_blocking(master, False)
if os.path.lexists(link):
    os.remove(link)
os.symlink(os.ttyname(slave), link)
print("board on", link, "->", os.ttyname(slave), flush=True)
inbuf, last = b"", 0.0
try:
    while True:
        ready, _, _ = select.select([master, sys.stdin], [], [], 0.2)
        out = []
        if sys.stdin in ready:
            words = sys.stdin.readline().split()
            if len(words) == 2 and words[0] == "stall":
                stalled.add(int(words[1]))
            elif len(words) == 2 and words[0] == "free":
                stalled.discard(int(words[1]))
            elif len(words) == 2:
                temps[int(words[0]) - 1] = float(words[1])
        if master in ready:
            try:
                inbuf += os.read(master, 1024)
            except (BlockingIOError, OSError):
                pass
            while b"\n" in inbuf:
                line, inbuf = inbuf.split(b"\n", 1)
                out += take(line.decode("ascii", "replace").strip())
        if time.time() - last > 2:
            last = time.time()
            out += cycle()
        for line in out:
            try:
                os.write(master, (line + "\r\n").encode("ascii"))
            except BlockingIOError:
                pass  # nobody is reading the line

finally:
    os.remove(link)
