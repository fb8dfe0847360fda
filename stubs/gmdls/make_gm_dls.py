#!/usr/bin/env python3
"""Writes gm.dls, a tiny DLS level 1 sound set standing in for Windows' General MIDI set
(drivers/gm.dls): one melodic instrument (bank 0, program 0, all keys, a looped tone) and one
drum kit (drum flag, program 0, a short decaying noise). Standard library only; run it here."""
import math, os, random, struct

PERIOD = 84  # tone samples per cycle at 11025 Hz: 131.25 Hz, tuned down 6 cents to C3 (note 48)


def chunk(cid, data):
    return cid + struct.pack('<I', len(data)) + data + (b'\0' if len(data) % 2 else b'')


def lst(kind, *children):
    return chunk(b'LIST', kind + b''.join(children))


def info(name):
    return lst(b'INFO', chunk(b'INAM', name.encode('ascii') + b'\0'))


def wsmp(unity, fine, loop=None):
    head = struct.pack('<IHhiII', 20, unity, fine, 0, 0, 1 if loop else 0)
    return chunk(b'wsmp', head + (struct.pack('<IIII', 16, 0, *loop) if loop else b''))


def instrument(bank, program, table_index, wsmp_chunk, name):
    rgn = lst(b'rgn ', chunk(b'rgnh', struct.pack('<6H', 0, 127, 0, 127, 0, 0)), wsmp_chunk,
              chunk(b'wlnk', struct.pack('<HHII', 0, 0, 1, table_index)))
    return lst(b'ins ', chunk(b'insh', struct.pack('<III', 1, bank, program)),
               lst(b'lrgn', rgn), info(name))


def wave(rate, samples, wsmp_chunk, name):
    fmt = struct.pack('<HHIIHH', 1, 1, rate, rate * 2, 2, 16)
    data = struct.pack('<%dh' % len(samples), *samples)
    return lst(b'wave', chunk(b'fmt ', fmt), wsmp_chunk, chunk(b'data', data), info(name))


def main():
    # Tone: three harmonics, a short attack, then 20 cycles looped.
    tone = []
    for i in range(PERIOD * 24):
        x = 2 * math.pi * i / PERIOD
        env = min(1.0, i / 200.0)
        tone.append(int(12000 * env * (math.sin(x) + 0.3 * math.sin(2 * x) + 0.15 * math.sin(3 * x))))
    tone_wsmp = wsmp(48, -6, (PERIOD * 4, PERIOD * 20))
    # Drum: 0.1 s (22050 Hz) of noise decaying exponentially, not looped.
    rnd = random.Random(1)
    drum = [int(16000 * math.exp(-i / 400.0) * (rnd.random() * 2 - 1)) for i in range(2205)]
    drum_wsmp = wsmp(48, 0)

    waves = [wave(11025, tone, tone_wsmp, 'Tone'), wave(22050, drum, drum_wsmp, 'Noise')]
    offsets, pos = [], 0  # cues: offsets of each wave LIST from the start of the wvpl data
    for w in waves:
        offsets.append(pos)
        pos += len(w)
    body = (chunk(b'colh', struct.pack('<I', 2)) +
            lst(b'lins', instrument(0, 0, 0, tone_wsmp, 'Tone'),
                instrument(0x80000000, 0, 1, drum_wsmp, 'Drums')) +
            chunk(b'ptbl', struct.pack('<II', 8, len(offsets)) + struct.pack('<%dI' % len(offsets), *offsets)) +
            lst(b'wvpl', *waves) + info('Little Piano stand-in GM set'))
    out = os.path.join(os.path.dirname(os.path.abspath(__file__)), 'gm.dls')
    with open(out, 'wb') as f:
        f.write(chunk(b'RIFF', b'DLS ' + body))


if __name__ == '__main__':
    main()
