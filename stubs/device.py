#!/usr/bin/env python3
"""Stand-in for one QSB-S or EQUAD device on a serial port (these machines have no hardware).

It makes a pseudo-terminal, links it as --link (e.g. /dev/ttyUSB5, so that serial port lists
show it), and answers the text-line protocol of SyreLix's EDevice with real registers until it
is ended. Lines typed on its standard input move the device:
  count N    set the encoder count        turn N   turn the encoder by N counts (N may be < 0)
  inputs N   set the input bits (0-15)
"""
import argparse
import os
import pty
import select
import signal
import sys
import time
import tty

TICK = 1 / 512  # device time unit, seconds
MASK = 0xFFFFFFFF

parser = argparse.ArgumentParser(description=__doc__, formatter_class=argparse.RawDescriptionHelpFormatter)
parser.add_argument("--product", choices=["QSB-S", "EQUAD"], default="QSB-S")
parser.add_argument("--serial", type=int, default=1001)
parser.add_argument("--link", help="symlink to create for the port, e.g. /dev/ttyUSB5")
parser.add_argument("--uninitialized", action="store_true", help="answer as a device that is not initialized")
options = parser.parse_args()

if options.product == "EQUAD":
    registers = {"Configuration": 0}
else:
    registers = dict.fromkeys(["InputConfig", "EncoderCount", "InputState", "InputInterruptConfig",
                               "Match", "TriggerConfig", "Status", "IOConfig"], 0)
streams = {}  # register -> [threshold, interval, last value sent, tick last sent]
inputs = 0  # the input bits set from standard input
output = 0  # level of I/O pin 0 when it is an output
pulse_end = None
turn = 0
start = time.monotonic()

master, slave = pty.openpty()
tty.setraw(slave)
port = os.ttyname(slave)
if options.link:
    if os.path.lexists(options.link):
        os.remove(options.link)
    os.symlink(port, options.link)


def finish(*_):
    if options.link and os.path.islink(options.link):
        os.remove(options.link)
    os._exit(0)


signal.signal(signal.SIGTERM, finish)
signal.signal(signal.SIGINT, finish)


def ticks():
    return int((time.monotonic() - start) / TICK) & MASK


def send(line):
    os.write(master, (line + "\n").encode())


def pin0_is_output():
    config = registers.get("IOConfig", 0)
    return config & 1 and config & (1 << 12)


def idle_level():
    return 1 if registers["IOConfig"] & (1 << 8) else 0  # active low idles high


def input_state():
    if pin0_is_output():
        return (inputs & ~1) | output
    return inputs


def value(register):
    return input_state() if register == "InputState" else registers[register]


def on_match():
    global output, pulse_end
    registers["Status"] |= 1
    if pin0_is_output():
        width = registers["InputInterruptConfig"]
        if width == 0:
            output ^= 1
        else:
            output = 1 - idle_level()
            pulse_end = time.monotonic() + (width - 0.5) * TICK


def set_count(count):
    registers["EncoderCount"] = count & MASK
    if registers["TriggerConfig"] and registers["EncoderCount"] == registers["Match"]:
        on_match()


def command(line):
    global output
    fields = line.split()
    try:
        if fields == ["ID"]:
            return "I %s %d 1.0 %d" % (options.product, options.serial, 0 if options.uninitialized else 1)
        register = fields[1]
        if register not in registers:
            return "X"
        if fields[0] == "R":
            streams.pop(register, None)
        elif fields[0] == "W":
            if register == "EncoderCount":
                set_count(int(fields[2]))
            elif register != "InputState":
                registers[register] = int(fields[2]) & MASK
            if register == "IOConfig":
                output = idle_level()
        elif fields[0] == "S":
            streams[register] = [int(fields[2]), int(fields[3]), value(register), ticks()]
        else:
            return "X"
        return "A %s %d %d" % (register, value(register), ticks())
    except (IndexError, ValueError):
        return "X"


def person(line):
    global inputs, turn
    fields = line.split()
    if len(fields) == 2 and fields[0] in ("count", "turn", "inputs"):
        number = int(fields[1])
        if fields[0] == "count":
            set_count(number)
        elif fields[0] == "turn":
            turn += number
        else:
            inputs = number & 0xF


def stream():
    now = ticks()
    for register, state in streams.items():
        threshold, interval, last, sent = state
        current = value(register)
        if now == sent or (now - sent) & MASK < interval:
            continue
        moved = min((current - last) & MASK, (last - current) & MASK)
        if (threshold == 0 and register != "InputState") or (moved >= max(threshold, 1)):
            send("E %s %d %d" % (register, current, now))
            state[2:] = [current, now]


received = b""
watch = [master, sys.stdin]
next_step = time.monotonic()
while True:
    for ready in select.select(watch, [], [], TICK)[0]:
        if ready is master:
            received += os.read(master, 1024)
            while b"\n" in received:
                line, received = received.split(b"\n", 1)
                if line.strip():
                    send(command(line.decode(errors="replace")))
        else:
            typed = sys.stdin.readline()
            if not typed:
                watch.remove(sys.stdin)
            else:
                person(typed)
    if turn and time.monotonic() >= next_step:
        step = 1 if turn > 0 else -1
        set_count(registers["EncoderCount"] + step)
        turn -= step
        next_step = time.monotonic() + TICK
    if pulse_end and time.monotonic() >= pulse_end:
        output, pulse_end = idle_level(), None
    if options.product == "QSB-S":
        stream()
