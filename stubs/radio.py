#!/usr/bin/env python3
"""Stand-in for the radio (a device) at the other end of the CAT serial link.

It opens a pseudo-terminal and links its slave side at --port, so that the program lists and
opens it as a serial port. It answers only at --speed (read from the pty's termios, as the
program set it) and stays silent at any other speed, like a real radio. Its menus (banks A and
B where the model has them) and memory channels live in --state, a text file of lines
"A|B <EX key> <value>" and "M <channel> <data>|?" (? is an empty channel), loaded at start,
made in a plain initial form when missing, and written after every change. Commands, each
ending with ";", in the forms that Form1.vb uses for the model's family: ID; AI; MF; MF0; MF1;
EX read and set; MC select; MR read; MW write; anything else gets "?;".
"""
import argparse
import sys
import os
import select
import signal
import termios
import tty

# model: (ID reply, number of menus, number of memories), as Form1.vb's ConfirmRadio sets them
MODELS = {
    'FT-450': ('0241', 118, 99), 'FT-950': ('0310', 118, 99), 'FT-991': ('0570', 151, 99),
    'FT-1200': ('0582', 196, 117), 'FT-2000': ('0251', 138, 99), 'FT-3000': ('0460', 196, 99),
    'FT-5000': ('0362', 177, 99), 'FT-9000': ('0102', 125, 99), 'TS-480': ('020', 60, 99),
    'TS-570': ('017', 51, 90), 'TS-870': ('015', 68, 98), 'TS-590': ('021', 87, 99),
    'TS-2000': ('019', 62, 299)}
BANKED = ('TS-480', 'TS-590', 'TS-2000')
TS2000_SUBMENUS = {6: 2, 19: 2, 28: 5, 29: 2, 45: 4, 49: 2, 50: 6, 51: 5, 61: 5, 62: 5}
SPEEDS = {getattr(termios, 'B%d' % s): s for s in (4800, 9600, 19200, 38400, 57600, 115200)}


class Radio:
    def __init__(self, model, state_path):
        self.model, self.state_path = model, state_path
        self.radio_id, menus, memories = MODELS[model]
        self.ft = model.startswith('FT')
        self.menu_key_length = 3 if self.ft or model in ('TS-570', 'TS-870') else 7
        self.memory_key_length = 3 if self.ft else 4
        self.bank = 'A'
        self.menus = {'A': {}, 'B': {}}
        self.memories = {}
        if os.path.exists(state_path):
            self.load()
        else:
            self.initial_state(menus, memories)
            self.save()

    def initial_state(self, menus, memories):
        first = 1 if self.ft else 0
        for bank in ('A', 'B') if self.model in BANKED else ('A',):
            for i in range(first, menus + 1):
                if self.model == 'TS-2000' and i in TS2000_SUBMENUS:
                    keys = ['%03d0%d00' % (i, x) for x in range(1, TS2000_SUBMENUS[i] + 1)]
                else:
                    keys = ['%03d' % i + ('0000' if self.menu_key_length == 7 else '')]
                for key in keys:
                    self.menus[bank][key] = str((i + (5 if bank == 'B' else 0)) % 10)
        for channel in range(first, memories + 1):
            self.memories[channel] = None if channel % 5 == 2 else '%011d20' % (14000000 + 1000 * channel)

    def load(self):
        with open(self.state_path) as state:
            for line in state:
                kind, key, value = line.rstrip('\n').split(' ', 2)
                if kind == 'M':
                    self.memories[int(key)] = None if value == '?' else value
                else:
                    self.menus[kind][key] = value

    def save(self):
        with open(self.state_path + '.new', 'w') as state:
            for bank in ('A', 'B'):
                for key, value in self.menus[bank].items():
                    state.write('%s %s %s\n' % (bank, key, value))
            for channel, data in self.memories.items():
                state.write('M %d %s\n' % (channel, '?' if data is None else data))
        os.replace(self.state_path + '.new', self.state_path)

    def answer(self, command):
        """The reply to one command (without its ";"), or None for no reply."""
        name, rest = command[:2], command[2:]
        if command == 'ID':
            return 'ID' + self.radio_id
        if name == 'AI':
            return None
        if name == 'MF' and self.model in BANKED and rest in ('', '0', '1'):
            if rest == '':
                return 'MF' + ('0' if self.bank == 'A' else '1')
            self.bank = 'A' if rest == '0' else 'B'
            return None
        try:
            if name == 'EX':
                key, value = rest[:self.menu_key_length], rest[self.menu_key_length:]
                menus = self.menus[self.bank if self.model in BANKED else 'A']
                if key in menus and value == '':
                    return 'EX' + key + menus[key]
                if key in menus:
                    menus[key] = value
                    self.save()
                    return None
            elif name == 'MC' and int(rest) in self.memories:
                return '?' if self.memories[int(rest)] is None else None
            elif name in ('MR', 'MW'):
                key, data = rest[:self.memory_key_length], rest[self.memory_key_length:]
                channel = int(key[-3:])
                if name == 'MR' and data == '' and self.memories.get(channel) is not None:
                    return 'MR' + key + self.memories[channel]
                if name == 'MW' and data != '' and channel in self.memories:
                    self.memories[channel] = data
                    self.save()
                    return None
        except ValueError:
            pass
        return '?'


def main():
    parser = argparse.ArgumentParser(description=__doc__.split('\n')[0])
    parser.add_argument('--model', required=True, choices=sorted(MODELS))
    parser.add_argument('--speed', type=int, required=True, choices=sorted(SPEEDS.values()))
    parser.add_argument('--state', required=True)
    parser.add_argument('--port', default='/dev/ttyUSB0')
    args = parser.parse_args()
    radio = Radio(args.model, args.state)
    master, slave = os.openpty()
    tty.setraw(slave)
    if os.path.islink(args.port):
        os.remove(args.port)
    os.symlink(os.ttyname(slave), args.port)
    signal.signal(signal.SIGTERM, lambda *_: sys.exit(0))
    pending = ''
    try:
        while True:
            select.select([master], [], [])
            received = os.read(master, 4096).decode('latin-1')
            if SPEEDS.get(termios.tcgetattr(slave)[4]) != args.speed:
                pending = ''
                continue
            pending += received
            while ';' in pending:
                command, pending = pending.split(';', 1)
                reply = radio.answer(command) if command else None
                if reply is not None:
                    os.write(master, (reply + ';').encode('latin-1'))
    finally:
        os.remove(args.port)


if __name__ == '__main__':
    main()
