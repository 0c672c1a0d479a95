#!/usr/bin/env python3
# Device stand-in for a Filizola or Toledo serial scale: answers each ENQ on one end of a socat pty pair.
# Usage: balanca.py PORTA filizola|toledo PESO|I|N|S   (PESO in kg, e.g. 1.500; I/N/S: answer with that status letter)
import sys

porta, modelo, valor = sys.argv[1:4]
if valor in ("I", "N", "S"):
    dados = valor * 5                                 # status letter in place of the digits
elif modelo == "toledo":
    dados = "%06.3f" % float(valor)                   # Toledo: digits among dots, 1.5 -> "01.500"
else:
    dados = "%05d" % round(float(valor) * 1000)       # Filizola: grams in 5 digits, 1.5 -> "01500"
resposta = b"\x02" + dados.encode("ascii") + b"\x03"  # STX + dados + ETX

with open(porta, "r+b", buffering=0) as serial:
    while True:
        byte = serial.read(1)
        if not byte:
            break
        if byte == b"\x05":                           # ENQ: the host asks for the weight
            serial.write(resposta)
