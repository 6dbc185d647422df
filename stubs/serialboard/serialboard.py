#!/usr/bin/env python3
"""Stand-in for a fan-controller board on a serial line.

Offers a pseudo-terminal linked as COM9 (or the name given) in the current folder, which the
program opens as its COM port, and speaks the board's line protocol: a Firm line, parameter
(Prm) lines, Thm lines and Fan lines every cycle, and TestOn/TestOff answers. It takes SetPrm,
ExtThm, TestOn, Test and TestOff lines and answers from its changed state. Fan duty follows the
temperatures and parameters as the firmware computes it; tach follows the duty.

The tester sets temperatures on standard input: "<sensor number> <degrees>", e.g. "1 55".
Usage: serialboard.py [link name] [firmware name] [first temperatures...]
"""
import os, select, sys, time, tty

link = sys.argv[1] if len(sys.argv) > 1 else "COM9"
firm = sys.argv[2] if len(sys.argv) > 2 else "F1.00"
temps = [float(t) for t in sys.argv[3:]] + [30.0] * 4
temps = temps[:4]
FANS = 4
prm = {"Tmin": [30] * FANS, "Tmax": [50] * FANS, "Tstop": [25] * FANS, "Dmin": [30] * FANS,
       "Dmax": [100] * FANS, "Dman": [50] * FANS, "FanThm": [1] * FANS, "FanMan": [0] * FANS}
names = {"FanNam": ["Fan%d" % (i + 1) for i in range(FANS)], "ThmNam": ["Thm%d" % (i + 1) for i in range(4)]}
duty = [0.0] * FANS
test = {"fan": 0, "duty": 0}

def compute():
    for i in range(FANS):
        t = max(temps) if prm["FanThm"][i] == 0 else temps[prm["FanThm"][i] - 1]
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
    return int(3000 * d / 100)

def cycle():
    compute()
    lines = ["Prm,Firm," + firm]
    lines += ["Prm,%s,%s" % (k, ",".join(str(v) for v in vals)) for k, vals in prm.items()]
    lines += ["Prm,%s,%s" % (k, ",".join(vals)) for k, vals in names.items()]
    lines += ["Thm,%d,%s,%.1f" % (i + 1, names["ThmNam"][i], temps[i]) for i in range(4)]
    lines += ["Fan,%d,%s,%d,%.1f" % (i + 1, names["FanNam"][i], tach(i), duty[i]) for i in range(FANS)]
    return lines

def take(line):
    f = [x.strip() for x in line.split(",")]
    if f[0] == "SetPrm" and f[1] in prm:
        prm[f[1]] = [int(v) for v in f[2:2 + FANS]]
    elif f[0] == "SetPrm" and f[1] in names:
        names[f[1]] = f[2:2 + len(names[f[1]])]
    elif f[0] == "ExtThm":
        for i, v in enumerate(f[1:5]):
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
            if len(words) == 2:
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
