# Stand-in for IronRuby's engine: the IronRuby stub (Ruby.vb) runs this in Debian's ruby and sends
# one request a line: "run", "new" or "call" followed by values, each value one or more tokens.
# It answers "ok" or "err" followed by one value.
OUT = STDOUT.dup
$stdout = STDERR
OBJECTS = []

def decode(tokens)
  token = tokens.shift
  rest = token[1..]
  case token[0]
  when 'n' then nil
  when 'i' then rest.to_i
  when 'd' then rest.to_f
  when 's' then rest.unpack1('m0').force_encoding('UTF-8')
  when 'h', 'c' then OBJECTS[rest.to_i]
  when 'a' then Array.new(rest.to_i) { decode(tokens) }
  end
end

def encode(value)
  case value
  when nil then 'n'
  when Integer then "i#{value}"
  when Float then "d#{value}"
  when String then 's' + [value].pack('m0')
  when Array then (["a#{value.size}"] + value.map { |e| encode(e) }).join(' ')
  else
    OBJECTS << value
    "#{value.is_a?(Class) ? 'c' : 'h'}#{OBJECTS.size - 1}"
  end
end

while (line = STDIN.gets)
  tokens = line.split
  begin
    result = case tokens.shift
             when 'run'
               known = Object.constants
               TOPLEVEL_BINDING.eval(decode(tokens), decode(tokens))
               (Object.constants - known).map { |name| [name.to_s, Object.const_get(name)] }
                                         .select { |_, value| value.is_a?(Class) }
             when 'new' then decode(tokens).new(*decode(tokens))
             when 'call' then decode(tokens).public_send(decode(tokens), *decode(tokens))
             end
    OUT.puts 'ok ' + encode(result)
  rescue Exception => e
    OUT.puts 'err ' + encode("#{e.class}: #{e.message}")
  end
  OUT.flush
end
